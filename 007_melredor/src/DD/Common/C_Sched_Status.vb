' Maps rows of the C_SCHED_STATUS table, keyed by statusno, to an object holding a name and a
' colour string. Setters pass each value through PropertyModify and call PropertyHasChanged only
' when the stored value differs. Both strings are limited to 255 characters. _FromDictionary,
' _ToDictionary and _FromSQLReader copy raw column values directly to and from the backing fields,
' without truncation or notification.
Imports System.Runtime.Serialization

Namespace DD.Common
<Serializable()> <DataContract()> Public Class C_Sched_Status
    Inherits DDbase

    <IgnoreDataMember> Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_SCHED_STATUS"
        End Get
    End Property
    ''' <summary>
    ''' Assigning the key goes through the typed statusno setter, so it gets the same PropertyModify
    ''' call and notification, with the Object value implicitly converted to Integer.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey() As Object
        Get
            Return statusno
        End Get
        Set(ByVal value As Object)
            statusno = value
        End Set
    End Property
    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "statusno"
        End Get
    End Property


    Public Sub New()
    End Sub

    Public ReadOnly Property statusno_NiceID() As String
        Get
            Return Me.statusno.ToString()
        End Get
    End Property
    <DataMember> Public Overridable Property statusno() As Integer
        Get
            Return _statusno
        End Get
        Set(ByVal value As Integer)

            Dim changed As Boolean = False
            ' The value returned by PropertyModify, not the argument, is compared and stored.
            value = PropertyModify("statusno", value)

            If _statusno <> value Then changed = True

            If changed Then
                _statusno = value
                PropertyHasChanged("statusno")
            End If
        End Set
    End Property
    Private _statusno As Integer
    <DataMember> Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            ' Names over 255 characters keep only their first 255 before PropertyModify sees them.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : changed = True

            value = PropertyModify("name", value)


            ' Nothing is handled apart from Equals, which would throw on Nothing; Nothing
            ' replacing Nothing raises no notification.
            If value Is Nothing Then
                If _name IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_name) Then changed = True
            End If

            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    Private _name As String
    <DataMember> Public Overridable Property colour() As String
        Get
            Return _colour
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            ' Colour follows the same 255-character cut and Nothing-aware comparison as name.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : changed = True

            value = PropertyModify("colour", value)


            If value Is Nothing Then
                If _colour IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_colour) Then changed = True
            End If

            If changed Then
                _colour = value
                PropertyHasChanged("colour")
            End If
        End Set
    End Property
    Private _colour As String


    ''' <summary>
    ''' Column names and types that _SanitizeDictionary passes to DDbase.SanitizeDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim Fields As New Dictionary(Of String, System.Type)(3)
        Fields("statusno") = GetType(System.Int32)
        Fields("name") = GetType(System.String)
        Fields("colour") = GetType(System.String)
        Return Fields
    End Function
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Keys missing from dict leave their field untouched, and DBNull for statusno stores 0. Fields
    ''' are set directly, so the 255-character limit and change notification do not apply.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("statusno", o) Then
            If o Is DBNull.Value Then
                Me._statusno = Nothing
            Else
                Me._statusno = CType(o, System.Int32)
            End If
        End If
        If dict.TryGetValue("name", o) Then
            If o Is DBNull.Value Then
                Me._name = Nothing
            Else
                Me._name = CType(o, System.String)
            End If
        End If
        If dict.TryGetValue("colour", o) Then
            If o Is DBNull.Value Then
                Me._colour = Nothing
            Else
                Me._colour = CType(o, System.String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the three backing fields as-is, keyed by column name.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        Dim o As Object
        o = _statusno
        dict("statusno") = o
        o = _name
        dict("name") = o
        o = _colour
        dict("colour") = o
        Return dict
    End Function

    ''' <summary>
    ''' Only columns found in colidx are read, by ordinal; a NULL statusno becomes 0 and NULL
    ''' strings become Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("statusno", i) Then
            If reader.IsDBNull(i) Then
                Me._statusno = 0
            Else
                Me._statusno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                Me._name = Nothing
            Else
                Me._name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("colour", i) Then
            If reader.IsDBNull(i) Then
                Me._colour = Nothing
            Else
                Me._colour = reader.GetString(i)
            End If
        End If

    End Sub

End Class
End Namespace
