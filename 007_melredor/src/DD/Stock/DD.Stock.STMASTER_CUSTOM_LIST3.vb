' Maps one row of STMASTER_CUSTOM_LIST3 to an object: an integer key, customlist3no, and a
' description of up to 255 characters. Property setters filter values through PropertyModify and
' notify only on change. The loaders _FromDictionary and _FromSQLReader set the backing fields
' silently, and _ToDictionary returns both columns.
Imports System.Runtime.Serialization
Namespace DD.Stock
<Serializable()> _
<DataContract()> _
Public Class Stmaster_Custom_List3
    Inherits DDbase

#Region "Table"
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STMASTER_CUSTOM_LIST3"
        End Get
    End Property
#End Region

#Region "Primary Key"
    ''' <summary>
    ''' Key access for the base class is routed through customlist3no, so writes here get the
    ''' setter's PropertyModify and notification. The value must convert to Integer.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return customlist3no
        End Get
        Set(value As Object)
            customlist3no = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "customlist3no"
        End Get
    End Property

    ''' <summary>
    ''' Key text; shows "0" when no key has been set.
    ''' </summary>
    Public ReadOnly Property customlist3no_NiceID As String
        Get
            Return customlist3no.ToString
        End Get
    End Property
#End Region

#Region "Property: customlist3no"
    Private _customlist3no As Integer

    <DataMember()> _
    Public Overridable Property customlist3no As Integer
        Get
            Return _customlist3no
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("customlist3no", value)
            If _customlist3no <> value Then changed = True
            If changed Then
                _customlist3no = value
                PropertyHasChanged("customlist3no")
            End If
        End Set
    End Property 'customlist3no
#End Region

#Region "Property: description"
    Private _description As String
    ''' <summary>
    ''' MaxLength: 255
    ''' </summary>
    <DataMember()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' A value longer than 255 characters is truncated and marked changed up front. A
            ' 400-character input whose first 255 characters already match the stored text still
            ' raises the change.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("description", value)
            ' If no cut happened, only a Nothing/text switch or a case-sensitive text difference
            ' counts as a change.
            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_description) Then changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property 'description

#End Region

#Region "Fields"
    ''' <summary>
    ''' Field names and types given to SanitizeDictionary when _FromDictionary sanitizes its input.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(2)
        ret.Add("customlist3no", GetType(Integer))
        ret.Add("description", GetType(String))
        Return ret
    End Function
#End Region


#Region "FromDictionary"
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Sets backing fields directly. Absent keys are left alone, and DBNull maps to 0 for the key
    ''' and Nothing for the description. The 255-character cut does not apply here.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim v As Object = Nothing
        If dict.TryGetValue("customlist3no", v) Then
            If v Is DBNull.Value Then
                _customlist3no = Nothing
            Else
                _customlist3no = CInt(v)
            End If
        End If
        If dict.TryGetValue("description", v) Then
            If v Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(v)
            End If
        End If
    End Sub
#End Region
#Region "ToDictionary"
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(2)
        ret.Add("customlist3no", _customlist3no)
        ret.Add("description", _description)
        Return ret
    End Function
#End Region
#Region "FromSQLReader"
    ''' <summary>
    ''' Reads only the columns present in colidx, with null columns set to Nothing. GetInt32 and
    ''' GetString expect integer and text columns.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("customlist3no", i) Then
            If reader.IsDBNull(i) Then
                _customlist3no = Nothing
            Else
                _customlist3no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                _description = reader.GetString(i)
            End If
        End If
    End Sub
#End Region

End Class 'Custom_List3

End Namespace
