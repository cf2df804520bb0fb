' Represents one row of DB_SERVICEITEM_PROPERTY as a DDbase entity with an integer key and two
' strings, name and proptype, each capped at 255 characters. Setters filter values through
' PropertyModify and raise PropertyHasChanged only on a real change. The dictionary and
' IDataReader routines fill the backing fields directly, with no notification or truncation. Its
' Foreign Methods region is empty, so it declares no accessors for related rows.
Imports System.Runtime.Serialization

Namespace DD.Customer
''' <summary>
'''  The field Name probably matches constants intended for new Property objects for a class of objects.
'''  Where a site uses ALLOCATIONSTATUS to record the 'status' of an object we should expect to see
'''  two properties, ALLOCATIONSTATUS which records the current state of the object and 
'''  ALLOCATIONSTATUS_OPTIONS which holds a json map of options for ALLOCATIONSTATUS.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
<DataContract()> _
Public Class Db_Serviceitem_Property
    Inherits DDbase

#Region "Properties"

    ''' <summary>
    ''' Backing field for the key; _FromDictionary and _FromSQLReader write it without going through
    ''' the setter.
    ''' </summary>
    Private _db_serviceitem_propertyno As Integer
    Private _name As String
    Private _proptype As String

#End Region

#Region " System "

    ''' <summary>
    ''' Only runs the DDbase constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ' Note cannot have static methods in subclasses so they have to be here.
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "DB_SERVICEITEM_PROPERTY"
        End Get
    End Property

    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            Return db_serviceitem_propertyno
        End Get
        Set(ByVal value As Object)
            ' Routing through db_serviceitem_propertyno converts the object to Integer and applies
            ' PropertyModify and change notification.
            db_serviceitem_propertyno = value
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            return "db_serviceitem_propertyno"
        End Get
    End Property
    Public ReadOnly Property db_serviceitem_propertyno_NiceID() As String
        Get
            Return db_serviceitem_propertyno.ToString
        End Get
    End Property

    ''' <summary>
    ''' primary key
    ''' </summary>
    <DataMember()> _
    Public Overridable Property db_serviceitem_propertyno() As Integer
        Get
            Return _db_serviceitem_propertyno
        End Get
        Set(ByVal value As Integer)
            Dim propertyHasChangedFlag As Boolean = False
            ' PropertyModify's result replaces the input before it is compared with the stored
            ' key; PropertyHasChanged fires only when they differ.
            value = PropertyModify("db_serviceitem_propertyno", value)
            If _db_serviceitem_propertyno <> value Then
                propertyHasChangedFlag = True
            End If
            If propertyHasChangedFlag = True Then
                _db_serviceitem_propertyno = value
                PropertyHasChanged("db_serviceitem_propertyno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' .common_desc is varchar(255)
    ''' This tends to be a unique name for attributes.. common_desc is very like a
    ''' programming constant in nature.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            Dim propertyHasChangedFlag As Boolean = False
            ' Names over 255 characters are cut to the column width and flagged as changed, so a
            ' 300-character name notifies even if its first 255 characters match the current one.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                propertyHasChangedFlag = True
            End If
            value = PropertyModify("name", value)
            ' A Nothing-to-Nothing assignment is no change; otherwise strings are compared with
            ' Equals, which is case-sensitive.
            If value Is Nothing Then
                If _name Is Nothing Then
                Else
                    propertyHasChangedFlag = True
                End If
            ElseIf Not value.Equals(_name) Then
                propertyHasChangedFlag = True
            End If
            If propertyHasChangedFlag = True Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' .common_desc is varchar(255)
    ''' Property type: determines what input field is displayed for this property..
    ''' </summary>
    <DataMember()> _
    Public Overridable Property proptype() As String
        Get
            Return _proptype
        End Get
        Set(ByVal value As String)
            Dim propertyHasChangedFlag As Boolean = False
            ' Same 255-character truncation and forced change flag as name.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                propertyHasChangedFlag = True
            End If
            value = PropertyModify("proptype", value)
            If value Is Nothing Then
                If _proptype Is Nothing Then
                Else
                    propertyHasChangedFlag = True
                End If
            ElseIf Not value.Equals(_proptype) Then
                propertyHasChangedFlag = True
            End If
            If propertyHasChangedFlag = True Then
                _proptype = value
                PropertyHasChanged("proptype")
            End If
        End Set
    End Property

#End Region

#Region " Foreign Methods "


#End Region

#Region " Serialization Support "

    Private Shared Function _Fields() as Dictionary(Of String,Type)
        ' Maps each serialized key to its type for SanitizeDictionary.
        Dim d As New Dictionary(Of String,Type)(3)
            d("db_serviceitem_propertyno") = GetType(Integer)
            d("name") = GetType(String)
            d("proptype") = GetType(String)
        Return d
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String,Object)
        Return SanitizeDictionary(_Fields(),dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Optional sanitizing runs before any field is read, and absent keys keep their current
        ' field values.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim d As Object = Nothing
        If dict.TryGetValue("db_serviceitem_propertyno",d) Then
            ' DBNull becomes Nothing, which stores 0 in the Integer key; these direct writes skip
            ' truncation and notification.
            If d Is DBNull.Value Then _db_serviceitem_propertyno = Nothing Else _db_serviceitem_propertyno = CType(d,System.Int32)
        End If
        If dict.TryGetValue("name",d) Then
            If d Is DBNull.Value Then _name = Nothing Else _name = CType(d,System.String)
        End If
        If dict.TryGetValue("proptype",d) Then
            If d Is DBNull.Value Then _proptype = Nothing Else _proptype = CType(d,System.String)
        End If
    End Sub

    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
            ' Keys match the names _FromDictionary reads, so its output can be fed back in.
            d("db_serviceitem_propertyno") = _db_serviceitem_propertyno
            d("name") = _name
            d("proptype") = _proptype
        Return d
    End Function

    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' Columns are looked up by name; one missing from colidx leaves its field unchanged, and a
        ' NULL becomes Nothing.
        If colidx.TryGetValue("db_serviceitem_propertyno",i) Then
            If reader.IsDBNull(i) Then _db_serviceitem_propertyno = Nothing Else _db_serviceitem_propertyno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("name",i) Then
            If reader.IsDBNull(i) Then _name = Nothing Else _name = reader.GetString(i)
        End If
        If colidx.TryGetValue("proptype",i) Then
            If reader.IsDBNull(i) Then _proptype = Nothing Else _proptype = reader.GetString(i)
        End If
    End Sub

#End Region


End Class
End Namespace
