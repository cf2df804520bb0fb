' Maps one DBSTATUS2 row, keyed by the integer statusno, to an object whose two columns sit in
' private fields behind change-tracked properties. Each public setter passes the value through
' PropertyModify and calls PropertyHasChanged only when the stored value differs or was truncated.
' Rows are filled from a name/value dictionary or from an IDataReader with a
' column-name-to-ordinal map, and are dumped back out with _ToDictionary. These three paths write
' the backing fields directly, so loading a row records no changes.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports melredor.DDWCFUtils

Namespace DD.Customer
''' <summary>
''' Represents a row in the DBSTATUS2 table
''' </summary>
''' <remarks><para>
'''  <img src="uploads/ERDs/DBSTATUS2.png" /></para></remarks>
<Serializable()>
<DataContract()>
Public Class Dbstatus2
    Inherits DDbase
#Region "Properties"
    
    ''' <summary>
    ''' Name of backend table
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBSTATUS2"
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the value of the primary key
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return Me.statusno
        End Get
        Set(value As Object)
            ' Assigning through the statusno property rather than _statusno keeps PropertyModify
            ' and change tracking in play, and the Object value is implicitly converted to Int32.
            Me.statusno = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the name of the primary key identifier column
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "statusno"
        End Get
    End Property
    ''' <summary>
    ''' Returns representation of primary key - For simple (int) pk just returns pk value, for complex keys returns converted key to ID string.
    ''' </summary>
    Public ReadOnly Property statusno_NiceID As String
        Get
            ' For the single-integer key this is just its text. For example, statusno 42 gives
            ' "42".
            Return Me.statusno.ToString
        End Get
    End Property

    Private _statusno As Int32
    <DataMember()>
    Public Overridable Property statusno As Int32
        Get
            Return _statusno
        End Get
        Set(value As Int32)
            Dim changed As Boolean = False
            ' The comparison uses whatever PropertyModify returns, so setting the value already
            ' held neither stores it nor raises PropertyHasChanged.
            value = PropertyModify("statusno", value)
            If _statusno <> value Then changed = True
            If changed Then
                _statusno = value
                PropertyHasChanged("statusno")
            End If
        End Set
    End Property

    Private _description As String
    <DataMember()>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Text longer than 255 characters is cut to its first 255 before PropertyModify sees
            ' it. The cut alone marks a change, so an over-long string whose first 255 characters
            ' equal the stored text still raises PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("description", value)
            ' Nothing is tested separately because Equals cannot be called on a null reference.
            ' Nothing over Nothing is no change, while Nothing over text is one.
            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            Else
                If value.Equals(_description) = False Then changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This type map is handed to SanitizeDictionary and lists the same two columns that the
    ''' loaders read.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(2)
        d("statusno") = GetType(Int32)
        d("description") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied, and all other fields keep their values. DBNull
    ''' becomes Nothing, which sets statusno to 0. No truncation or change tracking happens here.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ov As Object = Nothing
        If dict.TryGetValue("statusno", ov) Then
            If ov Is DBNull.Value Then
                _statusno = Nothing
            Else
                _statusno = ov
            End If
        End If
        If dict.TryGetValue("description", ov) Then
            If ov Is DBNull.Value Then
                _description = Nothing
            Else
                _description = ov
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(2)
        d("statusno") = _statusno
        d("description") = _description
        Return d
    End Function

    ''' <summary>
    ''' Columns missing from colidx are skipped. A NULL statusno loads as 0 and a NULL description
    ''' as Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Int32 = 0
        If colidx.TryGetValue("statusno", i) Then
            If reader.IsDBNull(i) Then
                _statusno = Nothing
            Else
                _statusno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                _description = reader.GetString(i)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
