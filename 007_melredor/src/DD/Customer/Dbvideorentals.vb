' Maps one DBVIDEORENTALS row, keyed by the integer rentalno, to an object whose twelve columns
' are held in private fields behind change-tracked properties: eight Int32 columns, two nullable
' dates and two length-capped strings. Each public setter passes the incoming value through
' PropertyModify and compares the result with the stored field. Only on a difference or a
' truncation does it store the value and call PropertyHasChanged. Rows come in from a name/value
' dictionary (optionally run first through SanitizeDictionary with the _Fields type map) or from
' an IDataReader with a column-name-to-ordinal map, and they go out through _ToDictionary. These
' three paths touch the backing fields directly, so loading a row records no property changes.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports melredor.DDWCFUtils

Namespace DD.Customer
''' <summary>
''' Represents a row in the DBVIDEORENTALS table
''' </summary>
''' <remarks><para>
'''  <img src="uploads/ERDs/DBVIDEORENTALS.png" /></para></remarks>
<Serializable()>
<DataContract()>
Public Class Dbvideorentals
    Inherits DDbase
#Region "Properties"
    
    ''' <summary>
    ''' Name of backend table
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBVIDEORENTALS"
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the value of the primary key
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            ' The key is read and written through the rentalno property, so assigning it via
            ' __primarykey is change-tracked like any other set. The Object value must convert
            ' implicitly to Int32.
            Return Me.rentalno
        End Get
        Set(value As Object)
            Me.rentalno = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the name of the primary key identifier column
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "rentalno"
        End Get
    End Property
    ''' <summary>
    ''' Returns representation of primary key - For simple (int) pk just returns pk value, for complex keys returns converted key to ID string.
    ''' </summary>
    Public ReadOnly Property rentalno_NiceID As String
        Get
            ' For the single-integer key this is just its text. For example, rentalno 1007 gives
            ' "1007".
            Return Me.rentalno.ToString
        End Get
    End Property

    Private _rentalno As Int32
    <DataMember()>
    Public Overridable Property rentalno As Int32
        Get
            Return _rentalno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            ' Integer setters compare after PropertyModify, so setting the value already held (say
            ' branchno 3 over 3) neither stores it nor raises PropertyHasChanged.
            value = PropertyModify("rentalno", value)
            If _rentalno <> value Then changed = True
            If changed Then
                _rentalno = value
                PropertyHasChanged("rentalno")
            End If
        End Set
    End Property

    Private _branchno As Int32
    <DataMember()>
    Public Overridable Property branchno As Int32
        Get
            Return _branchno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("branchno", value)
            If _branchno <> value Then changed = True
            If changed Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    Private _custno As Int32
    <DataMember()>
    Public Overridable Property custno As Int32
        Get
            Return _custno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("custno", value)
            If _custno <> value Then changed = True
            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This field is Nullable so that a NULL date stays distinguishable from a real one, unlike the
    ''' Int32 columns, where NULL loads as 0.
    ''' </summary>
    Private _datein As Nullable(Of DateTime)
    <DataMember()>
    Public Overridable Property datein As Nullable(Of DateTime)
        Get
            Return _datein
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            value = PropertyModify("datein", value)
            ' An empty incoming date is a change only if a date is currently held. Otherwise
            ' Nullable.Equals compares the two, and a held date against an empty field counts as
            ' different. DateTime equality looks only at ticks, so the same instant with a
            ' different Kind is not a change.
            If value.HasValue = False Then
                If _datein.HasValue = True Then changed = True
            Else
                If value.Equals(_datein) = False Then changed = True
            End If
            If changed Then
                _datein = value
                PropertyHasChanged("datein")
            End If
        End Set
    End Property

    Private _dateout As Nullable(Of DateTime)
    <DataMember()>
    Public Overridable Property dateout As Nullable(Of DateTime)
        Get
            Return _dateout
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            ' The same rules as datein apply: an empty value is a change only when a date is held.
            value = PropertyModify("dateout", value)
            If value.HasValue = False Then
                If _dateout.HasValue = True Then changed = True
            Else
                If value.Equals(_dateout) = False Then changed = True
            End If
            If changed Then
                _dateout = value
                PropertyHasChanged("dateout")
            End If
        End Set
    End Property

    Private _empno As Int32
    <DataMember()>
    Public Overridable Property empno As Int32
        Get
            Return _empno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("empno", value)
            If _empno <> value Then changed = True
            If changed Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    Private _invno As Int32
    <DataMember()>
    Public Overridable Property invno As Int32
        Get
            Return _invno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("invno", value)
            If _invno <> value Then changed = True
            If changed Then
                _invno = value
                PropertyHasChanged("invno")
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
            ' nota is cut to its first 80 characters before PropertyModify runs, so a
            ' 100-character note keeps only characters 1 to 80. The cut alone counts as a change,
            ' even when those 80 characters match the stored text.
            If value IsNot Nothing AndAlso value.Length > 80 Then
                value = value.Substring(0, 80)
                changed = True
            End If
            value = PropertyModify("nota", value)
            ' Nothing is tested separately because Equals cannot be called on a null reference.
            If value Is Nothing Then
                If _nota IsNot Nothing Then changed = True
            Else
                If value.Equals(_nota) = False Then changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private _returned As String
    <DataMember()>
    Public Overridable Property returned As String
        Get
            Return _returned
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' returned holds at most one character, so "abc" is stored as "a". Because truncation
            ' sets changed, assigning "abc" over an existing "a" still raises PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 1 Then
                value = value.Substring(0, 1)
                changed = True
            End If
            value = PropertyModify("returned", value)
            If value Is Nothing Then
                If _returned IsNot Nothing Then changed = True
            Else
                If value.Equals(_returned) = False Then changed = True
            End If
            If changed Then
                _returned = value
                PropertyHasChanged("returned")
            End If
        End Set
    End Property

    Private _serverno As Int32
    <DataMember()>
    Public Overridable Property serverno As Int32
        Get
            Return _serverno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("serverno", value)
            If _serverno <> value Then changed = True
            If changed Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    Private _stockno As Int32
    <DataMember()>
    Public Overridable Property stockno As Int32
        Get
            Return _stockno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("stockno", value)
            If _stockno <> value Then changed = True
            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    Private _useredit As Int32
    <DataMember()>
    Public Overridable Property useredit As Int32
        Get
            Return _useredit
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            value = PropertyModify("useredit", value)
            If _useredit <> value Then changed = True
            If changed Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the column-to-type map for all twelve fields, handed to SanitizeDictionary when
    ''' _FromDictionary is called with sanitize True. The dates are listed as Nullable(Of DateTime)
    ''' and the rest as Int32 or String.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(12)
        d("rentalno") = GetType(Int32)
        d("branchno") = GetType(Int32)
        d("custno") = GetType(Int32)
        d("datein") = GetType(Nullable(Of DateTime))
        d("dateout") = GetType(Nullable(Of DateTime))
        d("empno") = GetType(Int32)
        d("invno") = GetType(Int32)
        d("nota") = GetType(String)
        d("returned") = GetType(String)
        d("serverno") = GetType(Int32)
        d("stockno") = GetType(Int32)
        d("useredit") = GetType(Int32)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied, and other fields keep their values. Fields are
    ''' written directly, so neither PropertyModify nor PropertyHasChanged runs and no string is
    ''' truncated. DBNull becomes Nothing, which leaves the dates empty but sets Int32 fields to 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ov As Object = Nothing
        If dict.TryGetValue("rentalno", ov) Then
            If ov Is DBNull.Value Then
                _rentalno = Nothing
            Else
                ' Non-null entries are assigned by implicit conversion from Object, so an entry
                ' that cannot convert to Int32 throws here.
                _rentalno = ov
            End If
        End If
        If dict.TryGetValue("branchno", ov) Then
            If ov Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = ov
            End If
        End If
        If dict.TryGetValue("custno", ov) Then
            If ov Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = ov
            End If
        End If
        If dict.TryGetValue("datein", ov) Then
            If ov Is DBNull.Value Then
                ' A Nothing entry, as _ToDictionary produces for an empty date, is not DBNull but
                ' still leaves the date empty. As a result, a dictionary from _ToDictionary loads
                ' back to the same values.
                _datein = Nothing
            Else
                _datein = ov
            End If
        End If
        If dict.TryGetValue("dateout", ov) Then
            If ov Is DBNull.Value Then
                _dateout = Nothing
            Else
                _dateout = ov
            End If
        End If
        If dict.TryGetValue("empno", ov) Then
            If ov Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = ov
            End If
        End If
        If dict.TryGetValue("invno", ov) Then
            If ov Is DBNull.Value Then
                _invno = Nothing
            Else
                _invno = ov
            End If
        End If
        If dict.TryGetValue("nota", ov) Then
            If ov Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = ov
            End If
        End If
        If dict.TryGetValue("returned", ov) Then
            If ov Is DBNull.Value Then
                _returned = Nothing
            Else
                _returned = ov
            End If
        End If
        If dict.TryGetValue("serverno", ov) Then
            If ov Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = ov
            End If
        End If
        If dict.TryGetValue("stockno", ov) Then
            If ov Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = ov
            End If
        End If
        If dict.TryGetValue("useredit", ov) Then
            If ov Is DBNull.Value Then
                _useredit = Nothing
            Else
                _useredit = ov
            End If
        End If
    End Sub

    ''' <summary>
    ''' Values go out unconverted: Int32 fields as boxed integers, an empty date as Nothing rather
    ''' than DBNull, and strings as stored. The capacity of 12 matches the field count.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(12)
        d("rentalno") = _rentalno
        d("branchno") = _branchno
        d("custno") = _custno
        d("datein") = _datein
        d("dateout") = _dateout
        d("empno") = _empno
        d("invno") = _invno
        d("nota") = _nota
        d("returned") = _returned
        d("serverno") = _serverno
        d("stockno") = _stockno
        d("useredit") = _useredit
        Return d
    End Function

    ''' <summary>
    ''' Because colidx maps column names to reader ordinals, the reader's column order does not
    ''' matter, and columns absent from it leave their fields untouched. Each column is read with
    ''' the typed getter matching its field. NULLs load as 0 for integers and as Nothing for dates
    ''' and strings, with no truncation or change tracking.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Int32 = 0
        If colidx.TryGetValue("rentalno", i) Then
            If reader.IsDBNull(i) Then
                _rentalno = Nothing
            Else
                _rentalno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("datein", i) Then
            If reader.IsDBNull(i) Then
                _datein = Nothing
            Else
                ' The DateTime from GetDateTime is wrapped into the Nullable field, so a non-NULL
                ' column always yields a held date.
                _datein = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("dateout", i) Then
            If reader.IsDBNull(i) Then
                _dateout = Nothing
            Else
                _dateout = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("empno", i) Then
            If reader.IsDBNull(i) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("invno", i) Then
            If reader.IsDBNull(i) Then
                _invno = Nothing
            Else
                _invno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                ' Strings are stored as read, even if they are longer than the 80-character limit
                ' that the nota setter enforces.
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("returned", i) Then
            If reader.IsDBNull(i) Then
                _returned = Nothing
            Else
                _returned = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                _useredit = Nothing
            Else
                ' As with every Int32 column here, a NULL useredit leaves 0, which cannot be told
                ' apart from a stored 0.
                _useredit = reader.GetInt32(i)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
