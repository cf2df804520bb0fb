' Maps one row of C_REPORTS_CUSTOMIZED, keyed by the string rkey, with a description, an owner and
' a binary report blob. The setters cut text to each column's width, pass the value through
' PropertyModify and call PropertyHasChanged only on a change. _FromDictionary and _FromSQLReader
' write the backing fields directly, and _ToDictionary returns them. These bulk paths do neither
' truncation nor notices.
Imports System.Runtime.Serialization

Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Reports_Customized
    Inherits DDbase

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_REPORTS_CUSTOMIZED"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The key is a string here, so CStr turns any given key into text before the rkey
            ' setter truncates and tracks it; for example, 42 becomes "42".
            Return rkey
        End Get
        Set(ByVal value As Object)
            rkey = CStr(value)
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "rkey"
        End Get
    End Property

    Public ReadOnly Property rkey_NiceID() As String
        Get
            Return rkey.ToString()
        End Get
    End Property

    Private _rkey As String 'Varchar(255)
    <DataMember()> _
    Public Overridable Property rkey() As String   'Varchar(255)
        Get
            Return _rkey
        End Get
        Set(ByVal value As String)
            Dim PropertyHasChanged As Boolean = False

            ' Keys over 255 characters are cut, so two keys that differ only after character 255
            ' end up the same, and the cut itself counts as a change.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                PropertyHasChanged = True
            End If

            value = PropertyModify("rkey", value)

            If value Is Nothing Then
                If Not _rkey Is Nothing Then PropertyHasChanged = True
            Else
                ' String Equals is ordinal and case-sensitive, so changing only the letter case
                ' counts as a change.
                If Not value.Equals(_rkey) Then
                    PropertyHasChanged = True
                End If
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _rkey = value


                Me.PropertyHasChanged("rkey")
            End If
        End Set
    End Property

    Private _description As String 'Varchar(50)
    <DataMember()> _
    Public Overridable Property description() As String   'Varchar(50)
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim PropertyHasChanged As Boolean = False

            ' Description is cut at 50 characters, so a 60-character value keeps its first 50, and
            ' the cut alone raises the notice.
            If Not value Is Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                PropertyHasChanged = True
            End If

            value = PropertyModify("description", value)

            If value Is Nothing Then
                If Not _description Is Nothing Then PropertyHasChanged = True
            Else
                If Not value.Equals(_description) Then
                    PropertyHasChanged = True
                End If
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _description = value


                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property

    Private _owner As String 'Varchar(20)
    <DataMember()> _
    Public Overridable Property owner() As String   'Varchar(20)
        Get
            Return _owner
        End Get
        Set(ByVal value As String)
            Dim PropertyHasChanged As Boolean = False

            ' Owner is cut at 20 characters, with the same forced notice whenever a cut happens.
            If Not value Is Nothing AndAlso value.Length > 20 Then
                value = value.Substring(0, 20)
                PropertyHasChanged = True
            End If

            value = PropertyModify("owner", value)

            If value Is Nothing Then
                If Not _owner Is Nothing Then PropertyHasChanged = True
            Else
                If Not value.Equals(_owner) Then
                    PropertyHasChanged = True
                End If
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _owner = value


                Me.PropertyHasChanged("owner")
            End If
        End Set
    End Property

    Private _report() As Byte 'Blob
    <DataMember()> _
    Public Overridable Property report() As Byte()  'Blob
        Get
            Return _report
        End Get
        Set(ByVal value() As Byte)
            Dim PropertyHasChanged As Boolean = False

            value = PropertyModify("report", value)

            PropertyHasChanged = True 'Implicitly true, no other way to compare anyways


            ' Any assignment to report, including the same array again, stores it and raises the
            ' notice.
            If PropertyHasChanged = True Then
                'Continue to set the property

                _report = value


                Me.PropertyHasChanged("report")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Declared types used by SanitizeDictionary; report is binary here, while the same field name
    ''' is text in C_Report_Custom_Layout.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(4)

        dict("rkey") = GetType(String)
        dict("description") = GetType(String)
        dict("owner") = GetType(String)
        dict("report") = GetType(Byte())

        Return dict
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Applies only the keys present, and DBNull sets a field to Nothing. Values skip truncation
    ''' and PropertyModify, so an rkey longer than 255 characters is kept in full.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing

        If dict.TryGetValue("rkey", value) Then
            If value Is DBNull.Value Then
                _rkey = Nothing
            Else
                _rkey = value
            End If
        End If

        If dict.TryGetValue("description", value) Then
            If value Is DBNull.Value Then
                _description = Nothing
            Else
                _description = value
            End If
        End If

        If dict.TryGetValue("owner", value) Then
            If value Is DBNull.Value Then
                _owner = Nothing
            Else
                _owner = value
            End If
        End If

        If dict.TryGetValue("report", value) Then
            If value Is DBNull.Value Then
                _report = Nothing
            Else
                ' VB implicit conversion turns the object into Byte(), so a value of another type
                ' throws here.
                _report = value
            End If
        End If

    End Sub
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)

        ' Fields are copied out unchanged; a null field stays Nothing rather than DBNull, and
        ' report is the same array instance this object holds.
        dict("rkey") = _rkey
        dict("description") = _description
        dict("owner") = _owner
        dict("report") = _report

        Return dict
    End Function

    ''' <summary>
    ''' Only the columns named in colidx are read. Text comes from GetString, and the blob comes
    ''' from GetValue and is converted to Byte() on assignment.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("rkey", idx) Then
            If reader.IsDBNull(idx) Then
                _rkey = Nothing
            Else
                _rkey = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("owner", idx) Then
            If reader.IsDBNull(idx) Then
                _owner = Nothing
            Else
                _owner = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("report", idx) Then
            If reader.IsDBNull(idx) Then
                _report = Nothing
            Else
                _report = reader.GetValue(idx)
            End If
        End If

    End Sub


End Class
End Namespace
