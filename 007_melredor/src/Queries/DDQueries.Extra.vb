' Reads sent-email rows from C_Sent_Email into common_sent_email_lookup objects and provides query
' classes that load every row of a given row type. The All function on each query class creates a
' new query bound to the given context, calls Run and then returns List. The row class can be
' filled in two ways: _FromSQLReader reads reader columns found by name through a column-index
' map, and _FromDictionary reads name/value pairs. _ToDictionary exports the values under the same
' names. The property setters raise change notifications, but both loaders write the backing
' fields directly and raise none.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Query typed over the common_sent_email_lookup rows defined below.
''' </summary>
Public Class common_sent_email_lookup_qry
    Inherits MelreDorQuery(Of common_sent_email_lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)

        ' This is set in the constructor, so every instance, including the one All creates, has
        ' the flag before Run is called.
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Each call creates a new query object, so separate calls share no query state. Run is called
    ''' before List is read.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of common_sent_email_lookup)
        Dim q As New common_sent_email_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class
''' <summary>
''' One read-only projection row per C_Sent_Email record. It maps to no single table and has no key.
''' </summary>
Public Class common_sent_email_lookup
    Inherits DDBaseGeneric(Of common_sent_email_lookup)

    ''' <summary>
    ''' Returns a fixed string that is kept out of serialization by IgnoreDataMember.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            Return "404da220d814104bcd9b1f770d3c4539fc69ee3d"
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing because the rows come from a SELECT over a table, not from a mapped table.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The setter discards whatever is assigned, so reading the key after any assignment still
    ''' returns Nothing.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Nothing over Nothing, or a value equal to the stored one, leaves the field alone and raises
    ''' no notification. For example, setting 5 when 5 is stored does nothing. Going from 5 to
    ''' Nothing, or from Nothing to 5, stores the new value and raises
    ''' PropertyHasChanged("sentemailno") once.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property sentemailno As Nullable(Of System.Int32)
        Get
            Return _sentemailno
        End Get
        Set(value As Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _sentemailno.HasValue Then changed = True
            Else
                If Not value.Equals(_sentemailno) Then changed = True
            End If
            If changed Then
                _sentemailno = value
                PropertyHasChanged("sentemailno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' String.Equals compares ordinally and is case-sensitive, so changing "Re" to "RE" counts as a
    ''' change and raises a notification.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property subject As String
        Get
            Return _subject
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _subject IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_subject) Then changed = True
            End If
            If changed Then
                _subject = value
                PropertyHasChanged("subject")
            End If
        End Set
    End Property
    <DataMember()> _
    Public Overridable Property to_adr As String
        Get
            Return _to_adr
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _to_adr IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_to_adr) Then changed = True
            End If
            If changed Then
                _to_adr = value
                PropertyHasChanged("to_adr")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable Equals compares the whole DateTime, so a value that differs only in the time of day
    ''' still counts as a change.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property sent As Nullable(Of System.DateTime)
        Get
            Return _sent
        End Get
        Set(value As Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _sent.HasValue Then changed = True
            Else
                If Not value.Equals(_sent) Then changed = True
            End If
            If changed Then
                _sent = value
                PropertyHasChanged("sent")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a plain Boolean and has no Nothing case. Only a value different from the stored one
    ''' is written and notified.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _selected <> value Then changed = True
            If changed Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This holds OCTET_LENGTH(STORAGE). A row whose STORAGE is NULL yields NULL, which loads as
    ''' Nothing rather than 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property size_bytes As Nullable(Of System.Int32)
        Get
            Return _size_bytes
        End Get
        Set(value As Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _size_bytes.HasValue Then changed = True
            Else
                If Not value.Equals(_size_bytes) Then changed = True
            End If
            If changed Then
                _size_bytes = value
                PropertyHasChanged("size_bytes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each property name to its declared type. It uses the same six keys as _ToDictionary,
    ''' and the initial capacity equals that count.
    ''' </summary>
    Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
        Dim ret As New Generic.Dictionary(Of String, Type)(6)
        ret("sentemailno") = GetType(Nullable(Of System.Int32))
        ret("subject") = GetType(String)
        ret("to_adr") = GetType(String)
        ret("sent") = GetType(Nullable(Of System.DateTime))
        ret("selected") = GetType(Boolean)
        ret("size_bytes") = GetType(Nullable(Of System.Int32))
        Return ret
    End Function
    ''' <summary>
    ''' A key that is missing leaves its field unchanged, and DBNull.Value becomes Nothing. Other
    ''' values go through VB implicit conversion. For example, "abc" for sentemailno throws
    ''' InvalidCastException, and any fields assigned before that key keep their new values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim val As Object = Nothing
        If dict.TryGetValue("sentemailno", val) Then
            If val Is System.DBNull.Value Then
                _sentemailno = Nothing
            Else
                _sentemailno = val
            End If
        End If
        If dict.TryGetValue("subject", val) Then
            If val Is System.DBNull.Value Then
                _subject = Nothing
            Else
                _subject = val
            End If
        End If
        If dict.TryGetValue("to_adr", val) Then
            If val Is System.DBNull.Value Then
                _to_adr = Nothing
            Else
                _to_adr = val
            End If
        End If
        If dict.TryGetValue("sent", val) Then
            If val Is System.DBNull.Value Then
                _sent = Nothing
            Else
                _sent = val
            End If
        End If
        ' Because selected is a non-nullable Boolean, DBNull maps to False rather than Nothing.
        If dict.TryGetValue("selected", val) Then
            If val Is System.DBNull.Value Then
                _selected = False
            Else
                _selected = val
            End If
        End If
        If dict.TryGetValue("size_bytes", val) Then
            If val Is System.DBNull.Value Then
                _size_bytes = Nothing
            Else
                _size_bytes = val
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empty values are stored as Nothing, not as DBNull.Value. Passing this dictionary back to
    ''' _FromDictionary restores the same values, because Nothing converts to Nothing, or to False
    ''' for selected.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Generic.Dictionary(Of String, Object)(6)
        dict("sentemailno") = _sentemailno
        dict("subject") = _subject
        dict("to_adr") = _to_adr
        dict("sent") = _sent
        dict("selected") = _selected
        dict("size_bytes") = _size_bytes
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps a column name to its reader ordinal, and any name not in the map leaves its
    ''' field unchanged. Each typed getter (GetInt32, GetString, GetDateTime, GetBoolean) expects
    ''' its column to hold data of that type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("sentemailno", i) Then
            If reader.IsDBNull(i) Then
                _sentemailno = Nothing
            Else
                _sentemailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("subject", i) Then
            If reader.IsDBNull(i) Then
                _subject = Nothing
            Else
                _subject = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("to_adr", i) Then
            If reader.IsDBNull(i) Then
                _to_adr = Nothing
            Else
                _to_adr = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("sent", i) Then
            If reader.IsDBNull(i) Then
                _sent = Nothing
            Else
                _sent = reader.GetDateTime(i)
            End If
        End If
        ' No table column backs selected. The SELECT supplies the literal 0 for it on every row.
        If colidx.TryGetValue("selected", i) Then
            If reader.IsDBNull(i) Then
                _selected = False
            Else
                _selected = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("size_bytes", i) Then
            If reader.IsDBNull(i) Then
                _size_bytes = Nothing
            Else
                _size_bytes = reader.GetInt32(i)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The XML literal's CDATA section returns the SQL text verbatim through .Value, so no escaping
    ''' is needed. The selected and size_bytes columns are computed by the query rather than stored
    ''' in the table.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            Return <sql><![CDATA[SELECT SENTEMAILNO,subject,TO_ADR,sent,0 as selected,OCTET_LENGTH(STORAGE) as size_bytes FROM C_Sent_Email]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' Wraps the exact Select_All text in a subquery so the count matches the number of rows that
    ''' query returns.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT SENTEMAILNO,subject,TO_ADR,sent,0 as selected,OCTET_LENGTH(STORAGE) as size_bytes FROM C_Sent_Email)]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' These backing fields are written directly by the two loaders, which bypass the setters'
    ''' change tracking.
    ''' </summary>
    Private _sentemailno As Nullable(Of System.Int32)
    Private _subject As String
    Private _to_adr As String
    Private _sent As Nullable(Of System.DateTime)
    Private _selected As Boolean
    Private _size_bytes As Nullable(Of System.Int32)

End Class
''' <summary>
''' Follows the same constructor-then-All pattern as common_sent_email_lookup_qry, but is typed over
''' common_suburb.
''' </summary>
Public Class common_suburb_qry
    Inherits MelreDorQuery(Of common_suburb)


    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)

        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of common_suburb)
        Dim q As New common_suburb_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class
End Namespace
