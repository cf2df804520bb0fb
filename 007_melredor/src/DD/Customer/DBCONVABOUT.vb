' Holds one row of the DBCONVABOUT table: an integer aboutno key and a description of at most 50
' characters. Assigning through the public properties sends the value through the inherited
' PropertyModify. The result is kept, with PropertyHasChanged raised, only when it differs from
' the stored value. Dictionary and data-reader loading fill the backing fields directly, skipping
' the 50-character limit, PropertyModify and notification. The double-underscore overrides expose
' the table name, key column and key value to DDbase, with key writes passing through aboutno.
Namespace DD.Customer

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Dbconvabout
    Inherits DDbase

#Region "Properties"
    Private _aboutno As Integer
    Private _description As String

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBCONVABOUT"
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.aboutno
        End Get
        Set(value As Object)
            ' CInt converts the boxed key, so Nothing yields 0, 2.5 yields 2 and a non-numeric
            ' string throws before the aboutno setter runs.
            Me.aboutno = CInt(value)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "aboutno"
        End Get
    End Property

    Public ReadOnly Property aboutno_NiceID As String
        Get
            Return aboutno.ToString
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property aboutno() As Integer
        Get
            Return _aboutno
        End Get
        Set(value As Integer)
            Dim propchange As Boolean = False

            ' The value compared and stored is the one PropertyModify returns, so notification
            ' follows that result rather than the caller's argument.
            value = Me.PropertyModify("aboutno", value)
            If Me._aboutno <> value Then propchange = True

            If propchange = True Then
                Me._aboutno = value
                Me.PropertyHasChanged("aboutno")
            End If
        End Set
    End Property

    ''' <summary>The plain english description of any of the values in this table.</summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim propchange As Boolean = False

            If value IsNot Nothing Then
                ' Text past 50 characters is cut to its first 50, and the cut on its own sets
                ' propchange, so a 60-character string matching the stored 50 still notifies.
                If value.Length > 50 Then
                    value = value.Substring(0, 50)
                    propchange = True
                End If
            End If

            value = Me.PropertyModify("description", value)
            ' Nothing is checked separately because Equals cannot be called on it; setting Nothing
            ' is a change only if text was held.
            If value Is Nothing Then
                If Me._description IsNot Nothing Then propchange = True
            Else
                If Not value.Equals(Me._description) Then propchange = True
            End If

            If propchange = True Then
                Me._description = value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property
#End Region

    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' Each call builds a new name-to-type map, the schema DDbase.SanitizeDictionary receives.
        Dim dict As New Dictionary(Of String, System.Type)(2)
        dict("aboutno") = GetType(Integer)
        dict("description") = GetType(String)

        Return dict
    End Function

    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Unless sanitize is True, the incoming dictionary is read unchanged.
        If sanitize = True Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing
        ' Keys not present leave fields alone. DBNull gives Nothing, so aboutno becomes 0. Other
        ' values are converted implicitly from Object and throw if they cannot convert.
        If dict.TryGetValue("aboutno", value) Then If value Is DBNull.Value Then _aboutno = Nothing Else _aboutno = value
        If dict.TryGetValue("description", value) Then If value Is DBNull.Value Then _description = Nothing Else _description = value
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(2)
        ' The stored fields are copied directly, so an aboutno loaded from DBNull is written as 0
        ' and a null description as Nothing.
        dict("aboutno") = _aboutno
        dict("description") = _description

        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0

        ' Columns absent from colidx are skipped, and present ones are read by ordinal; nulls
        ' become 0 or Nothing, bypassing the setters.
        If colidx.TryGetValue("aboutno", i) Then If reader.IsDBNull(i) Then _aboutno = Nothing Else _aboutno = reader.GetInt32(i)
        If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i)

    End Sub
End Class
End Namespace
