' Maps rows of the STMASTER_CUSTOM_LIST4 table onto a DDbase object: an integer key plus a
' description of up to 255 characters. The public setters pass each new value through
' PropertyModify, keep it only when it differs from the stored one, then call PropertyHasChanged.
' The bulk loaders _FromDictionary and _FromSQLReader write the backing fields directly and skip
' that path. _ToDictionary emits the same two keys, and _Fields supplies the name-to-type map that
' _SanitizeDictionary hands to the base SanitizeDictionary.
Imports System.Runtime.Serialization

Namespace DD.Stock
''' <summary>
''' STMASTER_CUSTOM_LIST4 Table DataClass [AUTO-GENERATED]
''' </summary>
''' <remarks>THIS IS AUTO-GENERATED CODE AND SHOULD NOT BE CHANGED AS IT WILL BE OVER-WRITTEN NEXT TIME THE CODE-GENERATOR RUNS
''' </remarks>
<Serializable>
<DataContract>
Public Class Stmaster_Custom_List4
    Inherits DDbase

    ''' <summary>
    ''' Backing fields are written by the setters and, without any checks or notifications, by the
    ''' loaders below.
    ''' </summary>
    Private _customlist4no As Integer
    Private _description As String

#Region "Constructor"


#End Region

#Region "Meta-Data"

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STMASTER_CUSTOM_LIST4"
        End Get
    End Property

    ''' <summary>
    ''' Return a Nice Version of the ID/Primary Key
    ''' </summary>
    Public ReadOnly Property customlist4no_NiceID As String
        Get
            Return customlist4no.ToString()
        End Get
    End Property


    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return customlist4no
        End Get
        Set(ByVal value As Object)
            ' Goes through the customlist4no setter, so a key change is reported like any other.
            ' CInt turns Nothing into 0 and throws on an object that cannot be converted to an
            ' integer.
            customlist4no = CInt(value)
        End Set
    End Property


    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "customlist4no"
        End Get
    End Property

    ''' <summary>
    ''' Sanitize this Dictionary such that it only contains valid column names/properties
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
#End Region

#Region "Table Properties"


    ''' <summary>
    ''' CUSTOMLIST4NO INTEGER [Unique/PK/Identity]
    ''' </summary>
    <DataMember>
    Public Overridable Property customlist4no As Integer
        Get
            Return _customlist4no
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            ' The comparison uses whatever PropertyModify returns, not the raw argument, so a
            ' modified value equal to the stored one raises nothing.
            value = CInt(Me.PropertyModify("customlist4no", value))
            If _customlist4no <> value Then changed = True
            If changed Then
                _customlist4no = value
                PropertyHasChanged("customlist4no")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DESCRIPTION VARCHAR (255)
    ''' </summary>
    <DataMember>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Truncation example: a 300-character string keeps its first 255 characters and forces
            ' changed to True. A notification is then raised even if the truncated text equals the
            ' stored one.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = CStr(Me.PropertyModify("description", value))
            ' Nothing counts as a change only when a value was stored. Otherwise String.Equals
            ' decides ordinally, so a difference in letter case counts as a change.
            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property


#End Region

#Region "Table Relationships"

#End Region

#Region "Constructors & Clone & Fields"

    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim dict = New Dictionary(Of String, System.Type)(2)

        dict("customlist4no") = GetType(Integer)
        dict("description") = GetType(String)

        Return dict
    End Function

#End Region

#Region "From-Dict/To-Dict"

    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize set, every key below is read from the filtered copy returned by
        ' _SanitizeDictionary instead of the caller's dictionary.
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim obj As Object = Nothing

        ' A key absent from dict leaves its field untouched. DBNull.Value maps the integer key to
        ' 0 through CInt(Nothing) and the description to Nothing.
        If dict.TryGetValue("customlist4no", obj) Then
            If obj Is DBNull.Value Then
                _customlist4no = CInt(Nothing)
            Else
                _customlist4no = CInt(obj)
            End If
        End If

        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(obj)
            End If
        End If

    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(2)

        ' Values go out as stored, with Nothing for an unset description rather than DBNull.Value.
        dict("customlist4no") = _customlist4no
        dict("description") = _description

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read. Setters are bypassed here, so no PropertyHasChanged is raised while loading.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("customlist4no", idx) Then

            If (reader.IsDBNull(idx)) Then
                _customlist4no = CInt(Nothing)
            Else
                _customlist4no = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("description", idx) Then

            If (reader.IsDBNull(idx)) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If

    End Sub
#End Region


End Class
End Namespace
