' Maps a row of the C_TITLE table to a DDbase object with a numeric key and a title held to 30
' characters when set through its property. The setters pass values through PropertyModify and
' call PropertyHasChanged only on a real change. The serialization members move both fields to and
' from dictionaries and data readers directly through the backing fields.
Imports System
Imports System.Data
Imports melredor.JSON
Imports System.Runtime.Serialization
Namespace DD.Common
    <Serializable()>
    <DataContract()>
    Public Class C_Title
        Inherits DDbase

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "C_TITLE"
            End Get
        End Property

        ''' <summary>
        ''' CInt conversion followed by the titleno setter, so a generic key assignment still runs
        ''' PropertyModify and notification.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return Me.titleno
            End Get
            Set(value As Object)
                Me.titleno = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "titleno"
            End Get
        End Property

        ''' <summary>
        ''' Decimal text of the key, "0" while it is unset.
        ''' </summary>
        Public ReadOnly Property titleno_NiceID As String
            Get
                Return Me.titleno.ToString()
            End Get
        End Property


        Private _titleno As Int32
        <DataMember()>
        Public Overridable Property titleno() As Int32
            Get
                Return Me._titleno
            End Get
            Set(value As Int32)
                ' Stored and announced only when PropertyModify's result differs from the current
                ' key.
                Dim _ch As Boolean = False
                value = PropertyModify("titleno", value)
                If Me._titleno <> value Then
                    _ch = True
                End If
                If _ch Then
                    Me._titleno = value
                    PropertyHasChanged("titleno")
                End If
            End Set
        End Property

        Private _title As String
        <DataMember()>
        Public Overridable Property title() As String
            Get
                Return Me._title
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Titles are capped at 30 characters, not 255 as elsewhere; for example, a
                ' 35-character title keeps its first 30 and always notifies.
                If (Not value Is Nothing) AndAlso value.Length > 30 Then
                    value = value.Substring(0, 30)
                    _ch = True
                End If
                value = PropertyModify("title", value)
                ' Null-safe, case-sensitive comparison against the stored title.
                If value Is Nothing Then
                    If Not Me._title Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._title) Then
                    _ch = True
                End If
                If _ch Then
                    Me._title = value
                    PropertyHasChanged("title")
                End If
            End Set
        End Property

#Region "Serialization"

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(2) From _
                {
                    {"titleno", GetType(Int32)},
                    {"title", GetType(System.String)}
                }
            Return dict
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Direct field assignment: the 30-character cap does not apply, missing keys are left
        ''' alone and DBNull becomes 0 or Nothing.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("titleno", o) Then
                If o Is DBNull.Value Then
                    Me._titleno = CType(CType(Nothing, Int32), Int32)
                Else
                    Me._titleno = CType(o, Int32)
                End If
            End If
            If dict.TryGetValue("title", o) Then
                If o Is DBNull.Value Then
                    Me._title = CType(Nothing, System.String)
                Else
                    Me._title = CType(o, System.String)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Both fields keyed by column name, readable back by _FromDictionary.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2) From _
                {
                    {"titleno", Me._titleno},
                    {"title", Me._title}
                }
            Return dict
        End Function

        ''' <summary>
        ''' Columns absent from colidx are skipped. NULL becomes 0 or Nothing, and as with
        ''' _FromDictionary no cap or notification applies.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("titleno", i) Then
                If reader.IsDBNull(i) Then
                    Me._titleno = CType(Nothing, Int32)
                Else
                    Me._titleno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("title", i) Then
                If reader.IsDBNull(i) Then
                    Me._title = CType(Nothing, System.String)
                Else
                    Me._title = reader.GetString(i)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
