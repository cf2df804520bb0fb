' Holds one C_FREIGHTMETHODS row: an integer key freightmethodsno and two text columns,
' description capped at 50 characters and nota at 255. The setters cut over-long text, pass the
' value through PropertyModify, and store it and call PropertyHasChanged only when it differs or
' was cut. _FromDictionary and _FromSQLReader fill the backing fields directly, skipping those
' rules, while _ToDictionary returns the three stored values.
Imports System.Runtime.Serialization

Namespace DD.Common

''' <summary>
''' C_Freightmethods
''' </summary>
<Serializable, DataContract()> _
Public Class C_Freightmethods
    Inherits DDbase

#Region " Properties "

    ''' <summary>Underlying meta data for C_Freightmethods</summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_FREIGHTMETHODS"
        End Get
    End Property

    ''' <summary>Underlying meta data for C_Freightmethods</summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            ' Reads the key through its property; __pkcolname gives the matching column name.
            Return Me.freightmethodsno
        End Get
        Set(ByVal value As Object)
            ' Uses the freightmethodsno setter, so the Object is converted to Int32 and change
            ' reporting runs.
            Me.freightmethodsno = value
        End Set
    End Property

    ''' <summary>Underlying meta data for C_Freightmethods</summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "freightmethodsno"
        End Get
    End Property


    ''' <summary>Get the NiceID for the table (freightmethodsno) </summary>
    Public ReadOnly Property freightmethodsno_NiceID() As String
        Get
            ' Decimal text of the key; an unset key gives "0".
            Return freightmethodsno.ToString
        End Get
    End Property

    ''' <summary>Field (freightmethodsno) - Primary Key</summary> 
    <DataMember()>
    Public Overridable Property freightmethodsno() As System.Int32
        Get
            Return Me._freightmethodsno
        End Get
        Set(ByVal value As System.Int32)
            Dim Modified As Boolean = False
            ' The comparison uses the value PropertyModify returns, so an equal result is not
            ' reported.
            value = PropertyModify("freightmethodsno", value)
            If Me._freightmethodsno <> value Then Modified = True
            If Modified Then
                Me._freightmethodsno = value
                PropertyHasChanged("freightmethodsno")
            End If
        End Set
    End Property
    Private _freightmethodsno As System.Int32

    ''' <summary>Field (description) </summary> 
    <DataMember()>
    Public Overridable Property description() As System.String
        Get
            Return Me._description
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' Truncation runs before PropertyModify, which receives the shortened text. A
            ' 60-character description becomes its first 50 characters, and because Modified is
            ' already True, the change is reported even if those 50 characters equal the stored
            ' text.
            If Not value Is Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : Modified = True
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If Me._description IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._description) Then
                Modified = True
            End If
            If Modified Then
                Me._description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As System.String

    ''' <summary>Field (nota) </summary> 
    <DataMember()>
    Public Overridable Property nota() As System.String
        Get
            Return Me._nota
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' Same rule with a 255-character limit: a 300-character nota keeps its first 255
            ' characters and is always reported as changed.
            If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : Modified = True
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If Me._nota IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._nota) Then
                Modified = True
            End If
            If Modified Then
                Me._nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _nota As System.String

#End Region

#Region " Overrides "

    ''' <summary>Returns Dictionary Array of Fields</summary>
    ''' <remarks>Allows For Easy Check For Fieldname Existence</remarks>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Field names and types handed to SanitizeDictionary; it lists the same three columns that
        ' _ToDictionary and _FromSQLReader use.
        Dim dict As New Dictionary(Of String, Type)(3)
        dict.Add("freightmethodsno", GetType(Int32))
        dict.Add("description", GetType(String))
        dict.Add("nota", GetType(String))
        Return dict
    End Function

    ''' <summary>Sanitize Dictionary Against Fields</summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Shared Shadows hides the base member of the same name, so only calls made through this
        ' class reach it.
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>Fill Object From Dictionary</summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Writes go straight to the backing fields, so the 50 and 255 limits are not applied here
        ' and nothing is reported as changed. Missing keys leave fields untouched.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ovalue = Nothing
        If dict.TryGetValue("freightmethodsno", ovalue) Then
            ' DBNull on the Int32 key stores Nothing, which becomes 0.
            If ovalue Is DBNull.Value Then Me._freightmethodsno = Nothing Else Me._freightmethodsno = ovalue
        End If
        If dict.TryGetValue("description", ovalue) Then
            If ovalue Is DBNull.Value Then Me._description = Nothing Else Me._description = ovalue
        End If
        If dict.TryGetValue("nota", ovalue) Then
            If ovalue Is DBNull.Value Then Me._nota = Nothing Else Me._nota = ovalue
        End If
    End Sub

    ''' <summary>Return Fields and Values in Dictionary Format</summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        ' Empty text columns are added as Nothing, not DBNull.
        dict.Add("freightmethodsno", Me._freightmethodsno)
        dict.Add("description", Me._description)
        dict.Add("nota", Me._nota)
        Return dict
    End Function

    ''' <summary>Fill Object From SQLDatareader</summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
        Dim fld As Int32 = 0
        ' Each column is read only if colidx gives its ordinal, so a query without a column leaves
        ' that field unchanged.
        If colidx.TryGetValue("freightmethodsno", fld) Then
            If reader.IsDBNull(fld) Then Me._freightmethodsno = Nothing Else Me._freightmethodsno = reader.GetInt32(fld)
        End If
        If colidx.TryGetValue("description", fld) Then
            ' A NULL text column becomes Nothing; GetString is used only for non-null values.
            If reader.IsDBNull(fld) Then Me._description = Nothing Else Me._description = reader.GetString(fld)
        End If
        If colidx.TryGetValue("nota", fld) Then
            If reader.IsDBNull(fld) Then Me._nota = Nothing Else Me._nota = reader.GetString(fld)
        End If
    End Sub

#End Region

#Region " Methods "

#End Region 'Methods

#Region " Helper Methods/Properties "

#End Region

End Class
End Namespace
