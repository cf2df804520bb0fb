' Maps one row of the C_TEXT_TEMPLATE table to a DDbase object holding a numeric key, a name, a
' tag, the template text and a subject. Setters pass each value through PropertyModify, store it
' only when it differs from the current field, then call PropertyHasChanged with the column name.
' Name, tag and subject are first cut to 255 characters, while template has no length cap. The
' serialization region copies the same five fields to and from dictionaries and data readers
' straight through the backing fields, without running the setters.
Imports System
Imports System.Data
Imports melredor.JSON
Imports System.Runtime.Serialization
Namespace DD.Common
    <Serializable()>
    <DataContract()>
    Public Class C_Text_Template
        Inherits DDbase

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "C_TEXT_TEMPLATE"
            End Get
        End Property

        ''' <summary>
        ''' The setter converts with CInt and routes through the texttemplateno setter, so a generic
        ''' key assignment gets the same PropertyModify step and notification as a direct one.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return Me.texttemplateno
            End Get
            Set(value As Object)
                Me.texttemplateno = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "texttemplateno"
            End Get
        End Property

        ''' <summary>
        ''' Decimal text of the key; for example 17 becomes "17".
        ''' </summary>
        Public ReadOnly Property texttemplateno_NiceID As String
            Get
                Return Me.texttemplateno.ToString()
            End Get
        End Property


        Private _texttemplateno As Int32
        <DataMember()>
        Public Overridable Property texttemplateno() As Int32
            Get
                Return Me._texttemplateno
            End Get
            Set(value As Int32)
                ' Notifies only when PropertyModify's result differs from the stored key.
                Dim _ch As Boolean = False
                value = PropertyModify("texttemplateno", value)
                If Me._texttemplateno <> value Then
                    _ch = True
                End If
                If _ch Then
                    Me._texttemplateno = value
                    PropertyHasChanged("texttemplateno")
                End If
            End Set
        End Property

        Private _name As String
        <DataMember()>
        Public Overridable Property name() As String
            Get
                Return Me._name
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Over-long names keep their first 255 characters and always notify, even if the
                ' truncated text equals what is stored.
                If (Not value Is Nothing) AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _ch = True
                End If
                value = PropertyModify("name", value)
                ' Null-safe, case-sensitive ordinal comparison decides whether anything changed;
                ' null over null is no change.
                If value Is Nothing Then
                    If Not Me._name Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._name) Then
                    _ch = True
                End If
                If _ch Then
                    Me._name = value
                    PropertyHasChanged("name")
                End If
            End Set
        End Property

        Private _tag As String
        <DataMember()>
        Public Overridable Property tag() As String
            Get
                Return Me._tag
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Same 255-character cap and forced notification as name.
                If (Not value Is Nothing) AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _ch = True
                End If
                value = PropertyModify("tag", value)
                If value Is Nothing Then
                    If Not Me._tag Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._tag) Then
                    _ch = True
                End If
                If _ch Then
                    Me._tag = value
                    PropertyHasChanged("tag")
                End If
            End Set
        End Property

        Private _template As String
        <DataMember()>
        Public Overridable Property template() As String
            Get
                Return Me._template
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Unlike the other text fields there is no length cap, so the whole template
                ' reaches PropertyModify and storage.
                value = PropertyModify("template", value)
                If value Is Nothing Then
                    If Not Me._template Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._template) Then
                    _ch = True
                End If
                If _ch Then
                    Me._template = value
                    PropertyHasChanged("template")
                End If
            End Set
        End Property

        Private _subject As String
        <DataMember()>
        Public Overridable Property subject() As String
            Get
                Return Me._subject
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Same 255-character cap and forced notification as name and tag.
                If (Not value Is Nothing) AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _ch = True
                End If
                value = PropertyModify("subject", value)
                If value Is Nothing Then
                    If Not Me._subject Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._subject) Then
                    _ch = True
                End If
                If _ch Then
                    Me._subject = value
                    PropertyHasChanged("subject")
                End If
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Map from column name to type for the five columns, used by SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(5) From _
                {
                    {"texttemplateno", GetType(Int32)},
                    {"name", GetType(System.String)},
                    {"tag", GetType(System.String)},
                    {"template", GetType(System.String)},
                    {"subject", GetType(System.String)}
                }
            Return dict
        End Function

        ''' <summary>
        ''' Cleans an incoming dictionary against _Fields; _FromDictionary calls it when sanitize is
        ''' True.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Backing fields are assigned directly, so nothing is truncated and PropertyHasChanged is
        ''' not raised. Missing keys leave fields unchanged, and DBNull resets a field to 0 or
        ''' Nothing. Over-long name, tag or subject values are stored as given.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("texttemplateno", o) Then
                If o Is DBNull.Value Then
                    Me._texttemplateno = CType(CType(Nothing, Int32), Int32)
                Else
                    ' CType converts the boxed value; one that cannot become an Int32 throws.
                    Me._texttemplateno = CType(o, Int32)
                End If
            End If
            If dict.TryGetValue("name", o) Then
                If o Is DBNull.Value Then
                    Me._name = CType(Nothing, System.String)
                Else
                    Me._name = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("tag", o) Then
                If o Is DBNull.Value Then
                    Me._tag = CType(Nothing, System.String)
                Else
                    Me._tag = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("template", o) Then
                If o Is DBNull.Value Then
                    Me._template = CType(Nothing, System.String)
                Else
                    Me._template = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("subject", o) Then
                If o Is DBNull.Value Then
                    Me._subject = CType(Nothing, System.String)
                Else
                    Me._subject = CType(o, System.String)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Current field values keyed by column name, in the shape _FromDictionary reads back.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(5) From _
                {
                    {"texttemplateno", Me._texttemplateno},
                    {"name", Me._name},
                    {"tag", Me._tag},
                    {"template", Me._template},
                    {"subject", Me._subject}
                }
            Return dict
        End Function

        ''' <summary>
        ''' Reads only the columns present in colidx, at each mapped ordinal. NULL maps to 0 or
        ''' Nothing, and the setters are not called, so the length caps do not apply.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("texttemplateno", i) Then
                If reader.IsDBNull(i) Then
                    Me._texttemplateno = CType(Nothing, Int32)
                Else
                    Me._texttemplateno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("name", i) Then
                If reader.IsDBNull(i) Then
                    Me._name = CType(Nothing, System.String)
                Else
                    Me._name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("tag", i) Then
                If reader.IsDBNull(i) Then
                    Me._tag = CType(Nothing, System.String)
                Else
                    Me._tag = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("template", i) Then
                If reader.IsDBNull(i) Then
                    Me._template = CType(Nothing, System.String)
                Else
                    Me._template = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("subject", i) Then
                If reader.IsDBNull(i) Then
                    Me._subject = CType(Nothing, System.String)
                Else
                    Me._subject = reader.GetString(i)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
