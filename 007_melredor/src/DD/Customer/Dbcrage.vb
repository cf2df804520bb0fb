' Represents one DBCRAGE row, keyed by the integer dbcrageno, that pairs a short age text with an
' integer points value. Each property setter filters its value through PropertyModify and calls
' PropertyHasChanged only on a real change. The reader and dictionary loaders assign the backing
' fields directly without notification. _ToDictionary emits the same three keys the loaders read,
' and _Fields gives their types to the base SanitizeDictionary when _FromDictionary is asked to
' sanitize.
Imports System.Runtime.Serialization

Namespace DD.Customer

    <Serializable()> _
    <DataContract()> _
    Public Class Dbcrage
        Inherits DDbase

        Public Sub New()

        End Sub

#Region "Properties"

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DBCRAGE"
            End Get
        End Property

        ''' <summary>
        ''' Assigning through dbcrageno means the key gets CInt conversion, PropertyModify and
        ''' change notification; Nothing becomes 0.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return dbcrageno
            End Get
            Set(ByVal value As Object)
                dbcrageno = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "dbcrageno"
            End Get
        End Property

        Public ReadOnly Property dbcrageno_NiceID As String
            Get
                Return dbcrageno.ToString()
            End Get
        End Property


        Private _dbcrageno As Int32
        <DataMember()> _
        Public Overridable Property dbcrageno() As Int32
            Get
                Return _dbcrageno
            End Get
            Set(ByVal value As Int32)
                Dim _changed As Boolean = False

                ' The comparison below uses PropertyModify's result, so a value it alters is
                ' judged against the stored key in its altered form.
                value = PropertyModify("dbcrageno", value)

                If _dbcrageno <> value Then
                    _changed = True
                End If

                If _changed = True Then
                    _dbcrageno = value
                    PropertyHasChanged("dbcrageno")
                End If
            End Set
        End Property


        Private _age As String
        <DataMember()> _
        Public Overridable Property age() As String
            Get
                Return _age
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                ' Age text is limited to 10 characters: "12345678901" is stored as "1234567890",
                ' and the truncation by itself forces a change notification.
                If Not value Is Nothing Then
                    If value.Length > 10 Then
                        value = value.Substring(0, 10)
                        _changed = True
                    End If
                End If

                value = PropertyModify("age", value)

                ' Equals is skipped for Nothing, and the comparison is case-sensitive, so only
                ' Nothing to Nothing or an identical string counts as unchanged.
                If value Is Nothing Then
                    If Not _age Is Nothing Then _changed = True
                Else
                    If Not value.Equals(_age) Then _changed = True
                End If

                If _changed = True Then
                    _age = value
                    PropertyHasChanged("age")
                End If
            End Set
        End Property


        Private _points As Int32
        <DataMember()> _
        Public Overridable Property points() As Int32
            Get
                Return _points
            End Get
            Set(ByVal value As Int32)
                Dim _changed As Boolean = False

                ' Integer setters have no range check here; any clamping must come from
                ' PropertyModify.
                value = PropertyModify("points", value)

                If _points <> value Then
                    _changed = True
                End If

                If _changed = True Then
                    _points = value
                    PropertyHasChanged("points")
                End If
            End Set
        End Property
#End Region

#Region "Fields"

        ''' <summary>
        ''' Must list every key the loaders and _ToDictionary use, with points typed as Int32 like
        ''' the key.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(3)
            fields.Add("dbcrageno", GetType(Int32))
            fields.Add("age", GetType(String))
            fields.Add("points", GetType(Int32))

            Return fields
        End Function

        Public Shared Overloads Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
#End Region
#Region "Import export"

        ''' <summary>
        ''' Keys not present keep their current values. DBNull sets dbcrageno and points to 0 and
        ''' age to Nothing, so a null points column cannot be told apart from zero afterwards.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim o As Object = Nothing
            If dict.TryGetValue("dbcrageno", o) Then
                If o Is DBNull.Value Then
                    _dbcrageno = Nothing
                Else
                    _dbcrageno = CInt(o)
                End If
            End If
            If dict.TryGetValue("age", o) Then
                If o Is DBNull.Value Then
                    _age = Nothing
                Else
                    _age = CStr(o)
                End If
            End If
            If dict.TryGetValue("points", o) Then
                If o Is DBNull.Value Then
                    _points = Nothing
                Else
                    _points = CInt(o)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Both integers are boxed as-is, and a null age appears as Nothing rather than DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim _dict As New Dictionary(Of String, Object)(3)
            _dict.Add("dbcrageno", _dbcrageno)
            _dict.Add("age", _age)
            _dict.Add("points", _points)

            Return _dict
        End Function

        ''' <summary>
        ''' Only columns named in colidx are read. GetInt32 expects dbcrageno and points to already
        ''' be 32-bit integer columns. Fields are written directly, so no change is signalled.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("dbcrageno", i) Then
                If reader.IsDBNull(i) Then
                    _dbcrageno = Nothing
                Else
                    _dbcrageno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("age", i) Then
                If reader.IsDBNull(i) Then
                    _age = Nothing
                Else
                    _age = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("points", i) Then
                If reader.IsDBNull(i) Then
                    _points = Nothing
                Else
                    _points = reader.GetInt32(i)
                End If
            End If

        End Sub

#End Region

    End Class

End Namespace
