' Maps one CORE_LINK_MAIN row, keyed by linkmainno, to an object with a name, a tag and a
' free-length settings_json text. Core_Link_Entitytype refers to this row by that key and fetches
' it through the context's Load or LoadCached. Every setter follows the same sequence: optional
' truncation, then PropertyModify, then a skip when nothing changed, and finally storing and
' calling PropertyHasChanged. The data functions copy the fields to and from dictionaries and
' readers directly, without that sequence.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Linq.Expressions
Imports System.Runtime.Serialization

Namespace DD.App
<Serializable()> _
<DataContract()> _
Public Class Core_Link_Main
    Inherits DDbase


    Private _linkmainno As Integer
    Private _name As String
    Private _tag As String
    Private _settings_json As String


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CORE_LINK_MAIN"
        End Get
    End Property


    ''' <summary>
    ''' The generic key property forwards to linkmainno, so a write through it behaves exactly like
    ''' setting linkmainno and needs a value CType can convert to Integer.
    ''' </summary>
    <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
        Get
            Return linkmainno
        End Get
        Set(value As Object)
            linkmainno = CType(value, Integer)
        End Set
    End Property


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "linkmainno"
        End Get
    End Property


Public ReadOnly Property linkmainno_NiceID() As String
        Get
            Return linkmainno.ToString()
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property linkmainno() As Integer
        Get
            Return _linkmainno
        End Get
        Set(value As Integer)
            Dim notifyChange As Boolean = False

            ' PropertyModify runs before the equality test, so the test compares the current field
            ' with whatever value PropertyModify returned, not with the caller's value.
            value = PropertyModify("linkmainno", value)

            ' Unlike the foreign-key setters in the linking classes, this key has no
            ' zero-to-Nothing rule and no existence check, so 0 is stored as an ordinary value.
            If _linkmainno = value Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _linkmainno = value
                PropertyHasChanged("linkmainno")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim notifyChange As Boolean = False

            ' Both name and tag are limited to 255 characters. A 256-character input keeps
            ' characters 0 to 254 and loses the last one.
            If (Not value Is Nothing) AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                notifyChange = True
            End If

            value = PropertyModify("name", value)


            If value Is Nothing Then
                If _name Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf value.Equals(_name) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property tag() As String
        Get
            Return _tag
        End Get
        Set(value As String)
            Dim notifyChange As Boolean = False

            If (Not value Is Nothing) AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                notifyChange = True
            End If

            value = PropertyModify("tag", value)


            If value Is Nothing Then
                If _tag Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf value.Equals(_tag) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _tag = value
                PropertyHasChanged("tag")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property settings_json() As String
        Get
            Return _settings_json
        End Get
        Set(value As String)
            Dim notifyChange As Boolean = False

            ' settings_json has no length cap, unlike name and tag, so text of any length reaches
            ' PropertyModify unchanged.
            value = PropertyModify("settings_json", value)


            If value Is Nothing Then
                If _settings_json Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf value.Equals(_settings_json) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _settings_json = value
                PropertyHasChanged("settings_json")
            End If
        End Set
    End Property
#Region "Data Functions"

    ''' <summary>
    ''' Lists the four column names with their types. SanitizeDictionary uses this list when
    ''' _FromDictionary is called with sanitize = True.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim l As New Dictionary(Of String, Type)(4)
        l("linkmainno") = GetType(Integer)
        l("name") = GetType(String)
        l("tag") = GetType(String)
        l("settings_json") = GetType(String)
        Return l
    End Function

    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Assigns the backing fields without the setters, so overlong name or tag text is stored
    ''' untruncated and no change events fire. A missing key leaves its field unchanged, while
    ''' DBNull clears it, which for the Integer key means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("linkmainno", o) Then
            If o Is System.DBNull.Value Then
                _linkmainno = Nothing
            Else
                _linkmainno = CType(o, Integer)
            End If
        End If
        If dict.TryGetValue("name", o) Then
            If o Is System.DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(o, String)
            End If
        End If
        If dict.TryGetValue("tag", o) Then
            If o Is System.DBNull.Value Then
                _tag = Nothing
            Else
                _tag = CType(o, String)
            End If
        End If
        If dict.TryGetValue("settings_json", o) Then
            If o Is System.DBNull.Value Then
                _settings_json = Nothing
            Else
                _settings_json = CType(o, String)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a new dictionary from the raw fields on every call, so changes to the returned
    ''' dictionary do not reach this object.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict("linkmainno") = _linkmainno
        dict("name") = _name
        dict("tag") = _tag
        dict("settings_json") = _settings_json
        Return dict
    End Function
    ''' <summary>
    ''' Only the columns found in colidx are read. A result set holding just linkmainno and name
    ''' leaves tag and settings_json as they were, and text columns are read with GetString.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("linkmainno", i) Then
            If reader.IsDBNull(i) Then
                _linkmainno = Nothing
            Else
                _linkmainno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                _name = Nothing
            Else
                _name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("tag", i) Then
            If reader.IsDBNull(i) Then
                _tag = Nothing
            Else
                _tag = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("settings_json", i) Then
            If reader.IsDBNull(i) Then
                _settings_json = Nothing
            Else
                _settings_json = reader.GetString(i)
            End If
        End If
    End Sub
#End Region

End Class

End Namespace
