' Holds one row of the DBCONTACTTYPE table: an integer id key and a description of at most 30
' characters. The public setters route each value through the inherited PropertyModify. They
' commit it and call PropertyHasChanged only when it differs from the held value. Bulk loading
' from a dictionary or an IDataReader assigns the backing fields directly, bypassing the
' 30-character cut, PropertyModify and notification. DDbase gets the table name, key column and
' key value through the double-underscore overrides, and the key setter delegates to id.
Namespace DD.Customer

''' <summary>This table describes/enumerates
''' different types of contacts people can have with your customers.</summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Dbcontacttype
    Inherits DDbase

#Region "Properties"
    Private _id As Integer
    Private _description As String

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBCONTACTTYPE"
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.id
        End Get
        Set(value As Object)
            ' CInt turns the boxed key into an Integer, so Nothing gives 0, 3.5 gives 4 and an
            ' unparsable string throws; the id setter then applies its usual change check.
            Me.id = CInt(value)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "id"
        End Get
    End Property

    Public ReadOnly Property id_NiceID As String
        Get
            Return id.ToString
        End Get
    End Property

    ''' <summary>LINK BACK TO THE DBCONTACTS.CONTACTGROUP</summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            Dim propchange As Boolean = False

            ' PropertyModify may replace the incoming id, and only its result is compared with and
            ' stored in _id.
            value = Me.PropertyModify("id", value)
            If Me._id <> value Then propchange = True

            If propchange = True Then
                Me._id = value
                Me.PropertyHasChanged("id")
            End If
        End Set
    End Property

    ''' <summary>The name of this contact type</summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim propchange As Boolean = False

            If value IsNot Nothing Then
                ' Only the first 30 characters are kept, and truncating alone marks a change, so
                ' notification fires even when those 30 characters equal the stored description.
                If value.Length > 30 Then
                    value = value.Substring(0, 30)
                    propchange = True
                End If
            End If

            value = Me.PropertyModify("description", value)
            ' The null branch avoids calling Equals on Nothing; assigning Nothing is a change only
            ' when a description was stored.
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
        ' A fresh map of column name to type is returned each call and is the field list given to
        ' DDbase.SanitizeDictionary.
        Dim dict As New Dictionary(Of String, System.Type)(2)
        dict("id") = GetType(Integer)
        dict("description") = GetType(String)

        Return dict
    End Function

    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize left False, the dictionary is used exactly as passed.
        If sanitize = True Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing
        ' A missing key keeps the current field. DBNull stores Nothing, which means 0 for id. Any
        ' other value relies on implicit conversion from Object and throws if it cannot convert.
        If dict.TryGetValue("id", value) Then If value Is DBNull.Value Then _id = Nothing Else _id = value
        If dict.TryGetValue("description", value) Then If value Is DBNull.Value Then _description = Nothing Else _description = value
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(2)
        ' Fields are copied as held, so an id loaded from DBNull comes out as 0 and an empty
        ' description as Nothing rather than DBNull.
        dict("id") = _id
        dict("description") = _description

        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0

        ' Only columns listed in colidx are read, by their ordinal; a database null becomes 0 or
        ' Nothing and no setter or notification runs.
        If colidx.TryGetValue("id", i) Then If reader.IsDBNull(i) Then _id = Nothing Else _id = reader.GetInt32(i)
        If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i)

    End Sub
End Class
End Namespace
