' Maps rows of the EMP_ACCIDENTTYPES table, keyed by accidenttypesno, to an object with a numeric
' key and a text description. Values arrive through three paths: property setters, _FromDictionary
' and _FromSQLReader. Only the setters pass values through PropertyModify and report them through
' PropertyHasChanged. The two bulk loaders write the backing fields directly and reach no tracking
' call. _ToDictionary is their inverse and uses the same key names that _Fields lists for
' sanitizing.
Imports System.Runtime.Serialization
Imports BackendServiceClient
Imports System.Data.SqlClient

Namespace DD.Employee

    <Serializable()>
    <DataContract()>
    Public Class Emp_Accidenttypes
        Inherits DDbase

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_ACCIDENTTYPES"
            End Get
        End Property

        <IgnoreDataMember>
        Public Overrides Property __primarykey() As Object
            Get
                Return accidenttypesno
            End Get
            Set(ByVal value As Object)
                ' Assigning the key here goes through the accidenttypesno setter, so it gets the
                ' same PropertyModify and change tracking as a direct assignment; the Object is
                ' converted to Integer at run time and throws if it cannot be.
                accidenttypesno = value
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "accidenttypesno"
            End Get
        End Property

        Public ReadOnly Property accidenttypesno_NiceID() As String
            Get
                Return accidenttypesno.ToString
            End Get
        End Property

        Private _accidenttypesno As Integer
        <DataMember()>
        Public Overridable Property accidenttypesno As Integer
            Get
                Return _accidenttypesno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' The value PropertyModify returns replaces the incoming one before the
                ' comparison, so an assignment equal to the stored number raises no
                ' PropertyHasChanged.
                value = PropertyModify("accidenttypesno", value)
                If _accidenttypesno <> value Then
                    changed = True
                End If
                If changed Then
                    _accidenttypesno = value
                    PropertyHasChanged("accidenttypesno")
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
                ' Text is cut to the 150-character limit before PropertyModify sees it; a
                ' 200-character string keeps only its first 150 characters.
                If Not value Is Nothing AndAlso value.Length > 150 Then
                    value = value.Substring(0, 150)
                    changed = True
                End If
                value = PropertyModify("description", value)
                ' Nothing is compared separately because Equals cannot be called on a null value;
                ' assigning Nothing over Nothing counts as no change.
                If value Is Nothing Then
                    If Not _description Is Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description) Then
                    changed = True
                End If
                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Names and types of every column this class carries; the keys must match the ones
        ''' _FromDictionary and _ToDictionary use, and SanitizeDictionary receives this map.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(2)
            fields("accidenttypesno") = GetType(Integer)
            fields("description") = GetType(String)
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' When sanitize is True, the incoming dictionary is first filtered through
        ''' _SanitizeDictionary against _Fields; keys that are absent leave their field untouched.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim value As Object = Nothing
            If dict.TryGetValue("accidenttypesno", value) Then
                If value Is DBNull.Value Then
                    ' A database null becomes Nothing, which for an Integer field stores 0, so
                    ' _ToDictionary later reports 0 rather than DBNull.
                    _accidenttypesno = Nothing
                Else
                    _accidenttypesno = CType(value, Integer)
                End If
            End If
            If dict.TryGetValue("description", value) Then
                If value Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CType(value, String)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            dict("accidenttypesno") = _accidenttypesno
            dict("description") = _description
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, so a query that omits a column simply
        ''' leaves that field as it was.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("accidenttypesno", idx) Then
                If reader.IsDBNull(idx) Then
                    _accidenttypesno = Nothing
                Else
                    _accidenttypesno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
        End Sub

    End Class

End Namespace
