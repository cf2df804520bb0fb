' Maps one row of the STOCK_MEASURE table to an object with an integer key, measureno, and a name
' of at most 255 characters. Each setter passes the value through PropertyModify and calls
' PropertyHasChanged only when the stored value actually changes. _FromDictionary and
' _FromSQLReader write the backing fields directly, so loading raises no change notices.
' _ToDictionary and _FromDictionary use the same two keys, so a dictionary produced by one can be
' fed back into the other.
Imports melredor.Utility
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Namespace DD.Stock
<Serializable()>
<DataContract()>
Public Class Stock_Measure : Inherits DDbase
#Region "System"
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STOCK_MEASURE"
        End Get
    End Property
    ''' <summary>
    ''' The generic primary key is measureno boxed as Object. Assigning it goes through the
    ''' measureno setter, so PropertyModify and change tracking still apply.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return measureno
        End Get
        Set(ByVal value As Object)
            measureno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "measureno"
        End Get
    End Property
#End Region

#Region "Public"
    Public ReadOnly Property measureno_NiceID As String
        Get
            Return measureno.ToString
        End Get
    End Property
#End Region

#Region "Properties"
    Private _measureno As Integer
    <DataMember()>
    Public Overridable Property measureno() As Integer
        Get
            Return _measureno
        End Get
        Set(ByVal value As Integer)
            Dim save As Boolean = False
            ' The value returned by PropertyModify, not the caller's value, is what gets compared
            ' and stored.
            value = PropertyModify("measureno", value)
            If _measureno <> value Then save = True
            If save Then
                _measureno = value
                PropertyHasChanged("measureno")
            End If
        End Set
    End Property
    Private _name As String
    <DataMember()>
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            Dim save As Boolean = False
            ' Truncation alone forces a save. A 300-character value is cut to its first 255
            ' characters, and PropertyHasChanged fires even if the result equals the current name.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                save = True
            End If
            value = PropertyModify("name", value)
            ' A Nothing on one side counts as a change only when the other side is not Nothing.
            ' Otherwise String.Equals decides, which is an ordinal, case-sensitive comparison.
            If value Is Nothing Then
                If _name IsNot Nothing Then save = True
            Else
                If Not value.Equals(_name) Then save = True
            End If
            If save Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
#End Region

#Region "Data Dictionary"
    ''' <summary>
    ''' Maps each column name to its .NET type; this map is handed to DDbase.SanitizeDictionary when
    ''' incoming dictionaries are sanitized.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim result As New Dictionary(Of String, Type)(2)
        result("measureno") = GetType(Integer)
        result("name") = GetType(String)
        Return result
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing
        ' DBNull becomes Nothing, which for the Integer field means 0. Fields are set directly,
        ' skipping truncation, PropertyModify and change notification.
        If dict.TryGetValue("measureno", value) Then If value Is DBNull.Value Then _measureno = Nothing Else _measureno = value
        If dict.TryGetValue("name", value) Then If value Is DBNull.Value Then _name = Nothing Else _name = value
    End Sub
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(2)
        dict("measureno") = _measureno
        dict("name") = _name
        Return dict
    End Function
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim x As Integer = 0
        ' Columns missing from colidx are left untouched, so a partial select keeps whatever
        ' values the object already held.
        If colidx.TryGetValue("measureno", x) Then If reader.IsDBNull(x) Then _measureno = Nothing Else _measureno = reader.GetInt32(x)
        If colidx.TryGetValue("name", x) Then If reader.IsDBNull(x) Then _name = Nothing Else _name = reader.GetString(x)
    End Sub
#End Region

End Class
End Namespace
