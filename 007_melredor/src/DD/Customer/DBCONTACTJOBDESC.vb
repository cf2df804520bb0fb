' Holds one row of the DBCONTACTJOBDESC table: an integer typeno key and a description of at most
' 35 characters. The public setters pass each new value through the inherited PropertyModify. They
' store the result and call PropertyHasChanged only when it differs from the held value. Loading
' from a dictionary or a data reader writes the backing fields directly, so those paths skip
' truncation, PropertyModify and change notification. The double-underscore overrides give DDbase
' the table name, key column and key value, and setting the key goes through the typeno setter.
Namespace DD.Customer

''' <summary>This database object enumerates various job types for customer contacts.</summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Dbcontactjobdesc
    Inherits DDbase

#Region "Properties"
    Private _typeno As Integer
    Private _description As String

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBCONTACTJOBDESC"
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.typeno
        End Get
        Set(value As Object)
            ' CInt converts the boxed key, so Nothing becomes 0, a Double 2.5 becomes 2 under
            ' banker's rounding, and a non-numeric string throws.
            Me.typeno = CInt(value)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "typeno"
        End Get
    End Property

    Public ReadOnly Property typeno_NiceID As String
        Get
            Return typeno.ToString
        End Get
    End Property

    ''' <summary>typeno - This is a PRIMARY KEY DEFAULT VALUE, Rev 0.01+ to add unique constraint</summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property typeno() As Integer
        Get
            Return _typeno
        End Get
        Set(value As Integer)
            Dim propchange As Boolean = False

            ' The comparison uses what PropertyModify returned, not the caller's value, so
            ' PropertyHasChanged fires only when that result differs from the stored number.
            value = Me.PropertyModify("typeno", value)
            If Me._typeno <> value Then propchange = True

            If propchange = True Then
                Me._typeno = value
                Me.PropertyHasChanged("typeno")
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
                ' Longer text keeps its first 35 characters, and the cut alone sets propchange, so
                ' a 40-character string whose first 35 characters equal the stored text still
                ' raises PropertyHasChanged.
                If value.Length > 35 Then
                    value = value.Substring(0, 35)
                    propchange = True
                End If
            End If

            value = Me.PropertyModify("description", value)
            ' Nothing is tested on its own because Equals cannot be called on a null reference;
            ' storing Nothing counts as a change only if text was held.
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
        ' A new column-to-type map is built on every call and serves as the schema passed to
        ' DDbase.SanitizeDictionary.
        Dim dict As New Dictionary(Of String, System.Type)(2)
        dict("typeno") = GetType(Integer)
        dict("description") = GetType(String)

        Return dict
    End Function

    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize = True Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing
        ' An absent key leaves the field as it was. DBNull stores Nothing, which is 0 for the
        ' integer. Other values go through implicit conversion from Object, which throws if they
        ' cannot convert.
        If dict.TryGetValue("typeno", value) Then If value Is DBNull.Value Then _typeno = Nothing Else _typeno = value
        If dict.TryGetValue("description", value) Then If value Is DBNull.Value Then _description = Nothing Else _description = value
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(2)
        ' The raw fields are copied, so a key loaded from DBNull returns as 0 and a null
        ' description as Nothing, never DBNull.
        dict("typeno") = _typeno
        dict("description") = _description

        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0

        ' colidx maps column names to reader ordinals, and a name missing from it is skipped; null
        ' columns become 0 or Nothing without calling the setters.
        If colidx.TryGetValue("typeno", i) Then If reader.IsDBNull(i) Then _typeno = Nothing Else _typeno = reader.GetInt32(i)
        If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i)

    End Sub
End Class
End Namespace
