' Holds one row of the C_HOLIDAY table: a key, a country number, a description, an optional date
' and a note. Setters pass values through PropertyModify, cut text to the column widths, and raise
' PropertyHasChanged only when the stored value changes. _FromDictionary and _FromSQLReader fill
' the backing fields directly, and _ToDictionary returns the same five columns. A row can
' therefore move between reader, dictionary and object without setter rules or notifications.
Namespace DD.Common

<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class C_Holiday
Inherits DDbase

    '** AUTO GENERATED CODE - DO NOT ALTER **

    'PRIMARY KEY NAME
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_HOLIDAY"
        End Get
    End Property
    ''' <summary>
    ''' The key is written through holidayno, so a value chosen by the caller passes PropertyModify
    ''' and notification like any other field.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return holidayno
        End Get
        Set(value As Object)
            'primary key is not an auto increment field!
            holidayno = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "holidayno"
        End Get
    End Property
    ''' <summary>
    ''' An unset key shows as "0" because the field is a plain Integer.
    ''' </summary>
    Public ReadOnly Property holidayno_NiceID() As String
        Get
            Return holidayno.ToString
        End Get
    End Property

    'HOLIDAYNO
    Private _holidayno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property holidayno() As Integer
        Get
            Return Me._holidayno
        End Get
        Set(value As Integer)
            Dim hasChanges As Boolean = False

            value = PropertyModify("holidayno", value)

            ' A change is raised only when the new key differs from the stored one.
            If Me._holidayno <> value Then hasChanges = True
            If hasChanges Then
                Me._holidayno = value
                PropertyHasChanged("holidayno")
            End If
        End Set
    End Property
    'COUNTRYNO
    Private _countryno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property countryno() As Integer
        Get
            Return Me._countryno
        End Get
        Set(value As Integer)
            Dim hasChanges As Boolean = False

            value = PropertyModify("countryno", value)

            ' countryno is a plain Integer, so 0 is kept as 0; no country row is checked and no
            ' country object is loaded.
            If Me._countryno <> value Then hasChanges = True
            If hasChanges Then
                Me._countryno = value
                PropertyHasChanged("countryno")
            End If
        End Set
    End Property
    'DESCRIPTION
    Private _description As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description() As String
        Get
            Return Me._description
        End Get
        Set(value As String)
            Dim hasChanges As Boolean = False
            ' Descriptions over 50 characters keep their first 50. A 60-character text is cut and
            ' always reported as changed, even when the cut text equals the stored one.
            If Not IsNothing(value) AndAlso value.Length > 50 Then value = value.Substring(0, 50) : hasChanges = True

            value = PropertyModify("description", value)

            If value Is Nothing Then
                If Not Me._description Is Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._description) Then hasChanges = True
            End If
            If hasChanges Then
                Me._description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    'HOLIDAYDATE
    Private _holidaydate As Date?
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property holidaydate() As Date?
        Get
            Return Me._holidaydate
        End Get
        Set(value As Date?)
            Dim hasChanges As Boolean = False

            value = PropertyModify("holidaydate", value)

            ' Clearing a set date raises a change, while a non-null date compares by value through
            ' Equals, so assigning the same date again raises nothing.
            If value Is Nothing Then
                If Me._holidaydate IsNot Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._holidaydate) Then hasChanges = True
            End If
            If hasChanges Then
                Me._holidaydate = value
                PropertyHasChanged("holidaydate")
            End If
        End Set
    End Property
    'NOTA
    Private _nota As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property nota() As String
        Get
            Return Me._nota
        End Get
        Set(value As String)
            Dim hasChanges As Boolean = False
            ' Notes are limited to 80 characters in the same way, with the same forced change flag
            ' when cut.
            If Not IsNothing(value) AndAlso value.Length > 80 Then value = value.Substring(0, 80) : hasChanges = True

            value = PropertyModify("nota", value)

            If value Is Nothing Then
                If Not Me._nota Is Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._nota) Then hasChanges = True
            End If
            If hasChanges Then
                Me._nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Type map for SanitizeDictionary, with one entry for each of the five columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(5)
        dict("holidayno") = GetType(Integer)
        dict("countryno") = GetType(Integer)
        dict("description") = GetType(String)
        dict("holidaydate") = GetType(Date?)
        dict("nota") = GetType(String)
        Return dict
    End Function

    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Fields are assigned directly: missing keys keep their values, DBNull clears them, and no
    ''' truncation or notification happens.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        ' For the Integer fields, DBNull gives 0 rather than Nothing.
        If dict.TryGetValue("holidayno", o) Then If o Is DBNull.Value Then _holidayno = Nothing Else _holidayno = o
        If dict.TryGetValue("countryno", o) Then If o Is DBNull.Value Then _countryno = Nothing Else _countryno = o
        If dict.TryGetValue("description", o) Then If o Is DBNull.Value Then _description = Nothing Else _description = o
        ' DirectCast needs a boxed Date or Nothing here; any other type raises
        ' InvalidCastException.
        If dict.TryGetValue("holidaydate", o) Then If o Is DBNull.Value Then _holidaydate = Nothing Else _holidaydate = DirectCast(o, Date?)
        If dict.TryGetValue("nota", o) Then If o Is DBNull.Value Then _nota = Nothing Else _nota = o
    End Sub
    ''' <summary>
    ''' Returns the five fields, with a missing date as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(5)
        dict("holidayno") = _holidayno
        dict("countryno") = _countryno
        dict("description") = _description
        dict("holidaydate") = _holidaydate
        dict("nota") = _nota
        Return dict
    End Function
    ''' <summary>
    ''' Reads only the columns present in colidx. The date column is read with GetDateTime and the
    ''' text columns with GetString.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("holidayno", i) Then If reader.IsDBNull(i) Then _holidayno = Nothing Else _holidayno = reader.GetInt32(i)
        If colidx.TryGetValue("countryno", i) Then If reader.IsDBNull(i) Then _countryno = Nothing Else _countryno = reader.GetInt32(i)
        If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i)
        If colidx.TryGetValue("holidaydate", i) Then If reader.IsDBNull(i) Then _holidaydate = Nothing Else _holidaydate = reader.GetDateTime(i)
        If colidx.TryGetValue("nota", i) Then If reader.IsDBNull(i) Then _nota = Nothing Else _nota = reader.GetString(i)
    End Sub
    'end of class 
End Class
'Namespace
End Namespace
