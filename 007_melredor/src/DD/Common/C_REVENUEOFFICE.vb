' Maps one row of C_REVENUEOFFICE, keyed by the integer revenueofficeno, onto a DDbase-derived
' object with four text columns. Each setter caps the length, passes the value through
' PropertyModify and calls PropertyHasChanged only on a real change. _FromDictionary and
' _FromSQLReader write the backing fields directly, bypassing that path. _ToDictionary emits the
' same five column names that _Fields types for _SanitizeDictionary, so its output can be loaded
' again.
Imports System.Data
Imports melredor.DD.Common

Namespace DD.Common
    ''' <summary>
    ''' Only the DataMember properties are serialized; the double-underscore members and
    ''' revenueofficeno_NiceID are left out.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContract()> _
    Public Class C_Revenueoffice
        Inherits DDbase

        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "C_REVENUEOFFICE"
            End Get
        End Property
        ''' <summary>
        ''' The setter converts the Object to Integer by late-bound rules through the
        ''' revenueofficeno setter, so "3" works and non-numeric text throws InvalidCastException.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return revenueofficeno
            End Get
            Set(ByVal Value As Object)
                revenueofficeno = Value
            End Set
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "revenueofficeno"
            End Get
        End Property

        ''' <summary>
        ''' Key as plain text, e.g. 9 gives "9"; not serialized, as it has no DataMember attribute.
        ''' </summary>
        Public ReadOnly Property revenueofficeno_NiceID() As String
            Get
                Return revenueofficeno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' The loaders write these backing fields directly, so loaded values skip PropertyModify
        ''' and PropertyHasChanged.
        ''' </summary>
        Private _revenueofficeno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property revenueofficeno() As Integer
            Get
                Return _revenueofficeno
            End Get
            Set(ByVal Value As Integer)
                ' PropertyModify's result, not the raw argument, is compared with the stored key,
                ' and an equal value causes no store and no change call.
                Dim modified As Boolean = False
                Value = PropertyModify("revenueofficeno", Value)
                If _revenueofficeno <> Value Then modified = True
                If modified Then
                    Me._revenueofficeno = Value
                    PropertyHasChanged("revenueofficeno")
                End If
            End Set
        End Property
        Private _address As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property address() As String
            Get
                Return _address
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Text over 255 characters keeps its first 255, and the cut alone marks a change.
                ' Assigning 260 characters whose first 255 equal the stored address still calls
                ' PropertyHasChanged.
                If Not Value Is Nothing AndAlso Value.Length > 255 Then
                    Value = Value.Substring(0, 255)
                    modified = True
                End If
                ' The cap runs only before this call, so a value returned by PropertyModify is
                ' stored whatever its length.
                Value = PropertyModify("address", Value)
                ' Nothing over Nothing is no change. Otherwise String.Equals compares ordinally
                ' and case-sensitively, so "Main St" replaced by "main st" counts as a change.
                If Value Is Nothing Then
                    If _address IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_address) Then modified = True
                End If
                If modified Then
                    Me._address = Value
                    PropertyHasChanged("address")
                End If
            End Set
        End Property
        Private _contacts As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property contacts() As String
            Get
                Return _contacts
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Same 255-character cap and change rule as address.
                If Not Value Is Nothing AndAlso Value.Length > 255 Then
                    Value = Value.Substring(0, 255)
                    modified = True
                End If
                Value = PropertyModify("contacts", Value)
                If Value Is Nothing Then
                    If _contacts IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_contacts) Then modified = True
                End If
                If modified Then
                    Me._contacts = Value
                    PropertyHasChanged("contacts")
                End If
            End Set
        End Property
        Private _revenueoffice As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property revenueoffice() As String
            Get
                Return _revenueoffice
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 100 characters, e.g. a 120-character name keeps its first 100.
                If Not Value Is Nothing AndAlso Value.Length > 100 Then
                    Value = Value.Substring(0, 100)
                    modified = True
                End If
                Value = PropertyModify("revenueoffice", Value)
                If Value Is Nothing Then
                    If _revenueoffice IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_revenueoffice) Then modified = True
                End If
                If modified Then
                    Me._revenueoffice = Value
                    PropertyHasChanged("revenueoffice")
                End If
            End Set
        End Property
        Private _telnumbers As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property telnumbers() As String
            Get
                Return _telnumbers
            End Get
            Set(ByVal Value As String)
                Dim modified As Boolean = False
                ' Capped at 255 characters like address and contacts.
                If Not Value Is Nothing AndAlso Value.Length > 255 Then
                    Value = Value.Substring(0, 255)
                    modified = True
                End If
                Value = PropertyModify("telnumbers", Value)
                If Value Is Nothing Then
                    If _telnumbers IsNot Nothing Then modified = True
                Else
                    If Not Value.Equals(_telnumbers) Then modified = True
                End If
                If modified Then
                    Me._telnumbers = Value
                    PropertyHasChanged("telnumbers")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Builds a new column-to-type map of all five columns on each call for SanitizeDictionary;
        ''' a new column must be added here and in the loaders and _ToDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim retval As New Dictionary(Of String, Type)(5)
            retval("revenueofficeno") = GetType(Integer)
            retval("address") = GetType(String)
            retval("contacts") = GetType(String)
            retval("revenueoffice") = GetType(String)
            retval("telnumbers") = GetType(String)
            Return retval
        End Function
        ''' <summary>
        ''' Shared wrapper that applies SanitizeDictionary with this class's type map and returns
        ''' its result.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Assigns the fields without caps or change calls. Keys missing from the map leave their
        ''' fields unchanged, and when sanitize is True the cleaned map is used instead.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("revenueofficeno", o) Then
                ' DBNull, a NULL column, becomes 0 for the key and Nothing for the strings.
                If o Is DBNull.Value Then
                    _revenueofficeno = 0
                Else
                    ' VB conversion from Object: a boxed Integer passes through, "12" becomes 12,
                    ' plain Nothing becomes 0, and non-numeric text throws InvalidCastException.
                    _revenueofficeno = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("address", o) Then
                If o Is DBNull.Value Then
                    _address = Nothing
                Else
                    ' A boxed number becomes its text, e.g. 5 to "5". No length cap applies, so a
                    ' loaded value can exceed the setter's limit.
                    _address = CType(o, String)
                End If
            End If
            If dict.TryGetValue("contacts", o) Then
                If o Is DBNull.Value Then
                    _contacts = Nothing
                Else
                    _contacts = CType(o, String)
                End If
            End If
            If dict.TryGetValue("revenueoffice", o) Then
                If o Is DBNull.Value Then
                    _revenueoffice = Nothing
                Else
                    _revenueoffice = CType(o, String)
                End If
            End If
            If dict.TryGetValue("telnumbers", o) Then
                If o Is DBNull.Value Then
                    _telnumbers = Nothing
                Else
                    _telnumbers = CType(o, String)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the fields into a new five-entry map keyed by column name. NULL strings appear as
        ''' Nothing rather than DBNull, and _FromDictionary reads them back as Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(5)
            d("revenueofficeno") = _revenueofficeno
            d("address") = _address
            d("contacts") = _contacts
            d("revenueoffice") = _revenueoffice
            d("telnumbers") = _telnumbers
            Return d
        End Function

        ''' <summary>
        ''' Reads the current row. colidx maps column names to ordinals, and a column absent from it
        ''' is skipped, so partial queries fill only the selected fields.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("revenueofficeno", idx) Then
                ' The NULL test runs before GetInt32 or GetString, so a NULL column yields 0 or
                ' Nothing instead of going through a typed getter.
                If reader.IsDBNull(idx) Then
                    _revenueofficeno = 0
                Else
                    _revenueofficeno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("address", idx) Then
                If reader.IsDBNull(idx) Then
                    _address = Nothing
                Else
                    _address = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("contacts", idx) Then
                If reader.IsDBNull(idx) Then
                    _contacts = Nothing
                Else
                    _contacts = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("revenueoffice", idx) Then
                If reader.IsDBNull(idx) Then
                    _revenueoffice = Nothing
                Else
                    _revenueoffice = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("telnumbers", idx) Then
                If reader.IsDBNull(idx) Then
                    _telnumbers = Nothing
                Else
                    _telnumbers = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class
End Namespace
