' Holds one C_FUNCTIONS row: an integer key functionno and five text columns. description,
' funksies and keywords are capped at 255 characters, moduleclass at 100 and procorfunc at 5.
' Every text setter follows the same steps: cut over-long text, pass it through PropertyModify,
' and store it and call PropertyHasChanged only when it differs or was cut. _FromDictionary and
' _FromSQLReader fill the backing fields without those steps, and _ToDictionary returns all six
' stored values.
Imports System.Runtime.Serialization

Namespace DD.Common

''' <summary>
''' C_Functions
''' </summary>
<Serializable, DataContract()> _
Public Class C_Functions
    Inherits DDbase

#Region " Properties "

    ''' <summary>Underlying meta data for C_Functions</summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_FUNCTIONS"
        End Get
    End Property

    ''' <summary>Underlying meta data for C_Functions</summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            ' The key is read through functionno; __pkcolname returns the matching column name.
            Return Me.functionno
        End Get
        Set(ByVal value As Object)
            ' Goes through the functionno setter, so the Object is converted to Int32 and
            ' PropertyModify and change reporting apply.
            Me.functionno = value
        End Set
    End Property

    ''' <summary>Underlying meta data for C_Functions</summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "functionno"
        End Get
    End Property


    ''' <summary>Get the NiceID for the table (functionno) </summary>
    Public ReadOnly Property functionno_NiceID() As String
        Get
            ' Decimal text of the key; a row whose key was never set gives "0".
            Return functionno.ToString
        End Get
    End Property

    ''' <summary>Field (functionno) - Primary Key</summary> 
    <DataMember()>
    Public Overridable Property functionno() As System.Int32
        Get
            Return Me._functionno
        End Get
        Set(ByVal value As System.Int32)
            Dim Modified As Boolean = False
            ' The value PropertyModify returns is what gets compared and stored, so returning the
            ' current key cancels the change.
            value = PropertyModify("functionno", value)
            If Me._functionno <> value Then Modified = True
            If Modified Then
                Me._functionno = value
                PropertyHasChanged("functionno")
            End If
        End Set
    End Property
    Private _functionno As System.Int32

    ''' <summary>Field (description) </summary> 
    <DataMember()>
    Public Overridable Property description() As System.String
        Get
            Return Me._description
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' Cuts text to 255 characters before PropertyModify sees it. A 300-character
            ' description keeps its first 255, and Modified is already True, so PropertyHasChanged
            ' fires even if the cut text equals the stored value.
            If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : Modified = True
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

    ''' <summary>Field (funksies) </summary> 
    <DataMember()>
    Public Overridable Property funksies() As System.String
        Get
            Return Me._funksies
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' funksies follows the same 255-character rule; an over-long value is always reported
            ' as changed.
            If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : Modified = True
            value = PropertyModify("funksies", value)
            If value Is Nothing Then
                If Me._funksies IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._funksies) Then
                Modified = True
            End If
            If Modified Then
                Me._funksies = value
                PropertyHasChanged("funksies")
            End If
        End Set
    End Property
    Private _funksies As System.String

    ''' <summary>Field (keywords) </summary> 
    <DataMember()>
    Public Overridable Property keywords() As System.String
        Get
            Return Me._keywords
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' keywords follows the same 255-character rule; for example, "a,b" over a stored "a,b"
            ' is not reported, but any cut value is.
            If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : Modified = True
            value = PropertyModify("keywords", value)
            If value Is Nothing Then
                If Me._keywords IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._keywords) Then
                Modified = True
            End If
            If Modified Then
                Me._keywords = value
                PropertyHasChanged("keywords")
            End If
        End Set
    End Property
    Private _keywords As System.String

    ''' <summary>Field (moduleclass) </summary> 
    <DataMember()>
    Public Overridable Property moduleclass() As System.String
        Get
            Return Me._moduleclass
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' moduleclass allows 100 characters, so a 120-character value keeps its first 100 and
            ' is reported as changed.
            If Not value Is Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : Modified = True
            value = PropertyModify("moduleclass", value)
            If value Is Nothing Then
                If Me._moduleclass IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._moduleclass) Then
                Modified = True
            End If
            If Modified Then
                Me._moduleclass = value
                PropertyHasChanged("moduleclass")
            End If
        End Set
    End Property
    Private _moduleclass As System.String

    ''' <summary>Field (procorfunc) </summary> 
    <DataMember()>
    Public Overridable Property procorfunc() As System.String
        Get
            Return Me._procorfunc
        End Get
        Set(ByVal value As System.String)
            Dim Modified As Boolean = False
            ' procorfunc allows only 5 characters: assigning "abcdefg" stores "abcde" and reports
            ' a change even when "abcde" was already stored.
            If Not value Is Nothing AndAlso value.Length > 5 Then value = value.Substring(0, 5) : Modified = True
            value = PropertyModify("procorfunc", value)
            If value Is Nothing Then
                If Me._procorfunc IsNot Nothing Then Modified = True
            ElseIf Not value.Equals(Me._procorfunc) Then
                Modified = True
            End If
            If Modified Then
                Me._procorfunc = value
                PropertyHasChanged("procorfunc")
            End If
        End Set
    End Property
    Private _procorfunc As System.String

#End Region

#Region " Overrides "

    ''' <summary>Returns Dictionary Array of Fields</summary>
    ''' <remarks>Allows For Easy Check For Fieldname Existence</remarks>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Field names and types handed to SanitizeDictionary; it covers all six columns that
        ' _ToDictionary and _FromSQLReader use.
        Dim dict As New Dictionary(Of String, Type)(6)
        dict.Add("functionno", GetType(Int32))
        dict.Add("description", GetType(String))
        dict.Add("funksies", GetType(String))
        dict.Add("keywords", GetType(String))
        dict.Add("moduleclass", GetType(String))
        dict.Add("procorfunc", GetType(String))
        Return dict
    End Function

    ''' <summary>Sanitize Dictionary Against Fields</summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Shared Shadows hides the base member of the same name, so a call through a DDbase
        ' reference does not reach this version.
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>Fill Object From Dictionary</summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Backing fields are written directly, so length limits, PropertyModify and change
        ' reporting are all skipped. A text longer than its column limit is stored as given, and
        ' keys missing from dict leave their fields unchanged.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ovalue = Nothing
        If dict.TryGetValue("functionno", ovalue) Then
            ' DBNull on the Int32 key stores Nothing, which VB turns into 0.
            If ovalue Is DBNull.Value Then Me._functionno = Nothing Else Me._functionno = ovalue
        End If
        If dict.TryGetValue("description", ovalue) Then
            ' For text fields, DBNull becomes Nothing; any other value is assigned as is.
            If ovalue Is DBNull.Value Then Me._description = Nothing Else Me._description = ovalue
        End If
        If dict.TryGetValue("funksies", ovalue) Then
            If ovalue Is DBNull.Value Then Me._funksies = Nothing Else Me._funksies = ovalue
        End If
        If dict.TryGetValue("keywords", ovalue) Then
            If ovalue Is DBNull.Value Then Me._keywords = Nothing Else Me._keywords = ovalue
        End If
        If dict.TryGetValue("moduleclass", ovalue) Then
            If ovalue Is DBNull.Value Then Me._moduleclass = Nothing Else Me._moduleclass = ovalue
        End If
        If dict.TryGetValue("procorfunc", ovalue) Then
            If ovalue Is DBNull.Value Then Me._procorfunc = Nothing Else Me._procorfunc = ovalue
        End If
    End Sub

    ''' <summary>Return Fields and Values in Dictionary Format</summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Empty text fields are added as Nothing, not DBNull; the key is always present, 0 if it
        ' was never set.
        Dim dict As New Dictionary(Of String, Object)(6)
        dict.Add("functionno", Me._functionno)
        dict.Add("description", Me._description)
        dict.Add("funksies", Me._funksies)
        dict.Add("keywords", Me._keywords)
        dict.Add("moduleclass", Me._moduleclass)
        dict.Add("procorfunc", Me._procorfunc)
        Return dict
    End Function

    ''' <summary>Fill Object From SQLDatareader</summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
        Dim fld As Int32 = 0
        ' Only columns whose ordinal colidx provides are read, so a query that omits a column
        ' leaves that field as it was.
        If colidx.TryGetValue("functionno", fld) Then
            If reader.IsDBNull(fld) Then Me._functionno = Nothing Else Me._functionno = reader.GetInt32(fld)
        End If
        If colidx.TryGetValue("description", fld) Then
            ' A NULL text column becomes Nothing; GetString is called only for non-null values,
            ' and the same holds for the text columns below.
            If reader.IsDBNull(fld) Then Me._description = Nothing Else Me._description = reader.GetString(fld)
        End If
        If colidx.TryGetValue("funksies", fld) Then
            If reader.IsDBNull(fld) Then Me._funksies = Nothing Else Me._funksies = reader.GetString(fld)
        End If
        If colidx.TryGetValue("keywords", fld) Then
            If reader.IsDBNull(fld) Then Me._keywords = Nothing Else Me._keywords = reader.GetString(fld)
        End If
        If colidx.TryGetValue("moduleclass", fld) Then
            If reader.IsDBNull(fld) Then Me._moduleclass = Nothing Else Me._moduleclass = reader.GetString(fld)
        End If
        If colidx.TryGetValue("procorfunc", fld) Then
            If reader.IsDBNull(fld) Then Me._procorfunc = Nothing Else Me._procorfunc = reader.GetString(fld)
        End If
    End Sub

#End Region

#Region " Methods "

#End Region 'Methods

#Region " Helper Methods/Properties "

#End Region

End Class
End Namespace
