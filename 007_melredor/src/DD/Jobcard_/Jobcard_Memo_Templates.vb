' Maps one row of JOBCARD_MEMO_TEMPLATES: a template with an integer key, a name capped at 255
' characters and a memo text with no length limit. The setters pass each value through
' PropertyModify and report a change only when the stored value differs. The dictionary and
' data-reader methods write the backing fields directly and report no changes.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Jobcard_
<System.Serializable> _
<DataContract()> _
Public Class Jobcard_Memo_Templates
    Inherits DDbase

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "JOBCARD_MEMO_TEMPLATES"
        End Get
    End Property
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return jobcard_memo_templatesno
        End Get
        Set(ByVal value As Object)
            ' CInt converts the incoming object, and the assignment goes through the key setter,
            ' so the change is reported.
            jobcard_memo_templatesno = CInt(value)
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "jobcard_memo_templatesno"
        End Get
    End Property
    Public ReadOnly Property jobcard_memo_templatesno_NiceID As String
        Get
            Return jobcard_memo_templatesno.ToString()
        End Get
    End Property
    Dim _jobcard_memo_templatesno As Integer
    <DataMember()> _
     Public Overridable Property jobcard_memo_templatesno() As Integer
        Get
            Return _jobcard_memo_templatesno
        End Get
        Set(ByVal Value As Integer)
            Dim __IsChanged As Boolean = False
            Value = PropertyModify("jobcard_memo_templatesno", Value)
            If _jobcard_memo_templatesno <> Value Then
                __IsChanged = True
            End If
            If __IsChanged Then
                _jobcard_memo_templatesno = Value
                PropertyHasChanged("jobcard_memo_templatesno")
            End If
        End Set
    End Property


    Dim _name As String
    <DataMember()> _
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            Dim __IsChanged As Boolean = False
            ' Longer names keep only their first 255 characters; for example, a 300-character name
            ' keeps characters 0 to 254. The flag is set before the comparison, so a truncated
            ' value is always stored and reported, even when it equals the current name.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                __IsChanged = True
            End If
            ' PropertyModify runs after truncation, so whatever it returns is stored without
            ' another length check.
            Value = PropertyModify("name", Value)
            If Value Is Nothing Then
                If _name IsNot Nothing Then __IsChanged = True
            ElseIf Not Value.Equals(_name) Then
                __IsChanged = True
            End If
            If __IsChanged Then
                _name = Value
                PropertyHasChanged("name")
            End If
        End Set
    End Property


    Dim _memo As String
    <DataMember()> _
    Public Overridable Property memo() As String
        Get
            Return _memo
        End Get
        Set(ByVal Value As String)
            Dim __IsChanged As Boolean = False
            ' Unlike name, memo has no length cap before PropertyModify.
            Value = PropertyModify("memo", Value)
            If Value Is Nothing Then
                If _memo IsNot Nothing Then __IsChanged = True
            ElseIf Not Value.Equals(_memo) Then
                __IsChanged = True
            End If
            If __IsChanged Then
                _memo = Value
                PropertyHasChanged("memo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Field types used by SanitizeDictionary when _FromDictionary is called with sanitize set.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret("jobcard_memo_templatesno") = GetType(Integer)
        ret("name") = GetType(String)
        ret("memo") = GetType(String)
        Return ret
    End Function
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes the backing fields directly, skipping both the 255-character cap on name and all
    ''' change reporting; keys that are absent leave their fields untouched, and DBNull becomes
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim obj As Object = Nothing
        If dict.TryGetValue("jobcard_memo_templatesno", obj) Then
            If obj Is DBNull.Value Then
                _jobcard_memo_templatesno = Nothing
            Else
                _jobcard_memo_templatesno = obj
            End If
        End If
        If dict.TryGetValue("name", obj) Then
            If obj Is DBNull.Value Then
                _name = Nothing
            Else
                _name = obj
            End If
        End If
        If dict.TryGetValue("memo", obj) Then
            If obj Is DBNull.Value Then
                _memo = Nothing
            Else
                _memo = obj
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the three stored fields keyed by column name; null strings come out as Nothing
    ''' rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret("jobcard_memo_templatesno") = _jobcard_memo_templatesno
        ret("name") = _name
        ret("memo") = _memo
        Return ret
    End Function
    ''' <summary>
    ''' Only columns present in colidx are read; a DBNull name or memo becomes Nothing, and a name
    ''' longer than 255 characters is stored as read because the setter is not used.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("jobcard_memo_templatesno", i) Then
            If reader.IsDBNull(i) Then
                _jobcard_memo_templatesno = Nothing
            Else
                _jobcard_memo_templatesno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                _name = Nothing
            Else
                _name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("memo", i) Then
            If reader.IsDBNull(i) Then
                _memo = Nothing
            Else
                _memo = reader.GetString(i)
            End If
        End If
    End Sub
End Class
End Namespace
