' Maps rows of the STOCK_ATTRIBUTE table onto a DDbase object: an integer key, name and type texts
' of up to 255 characters, and an integer orderer. Each setter passes the new value through
' PropertyModify and calls PropertyHasChanged only when the stored value changes; the text setters
' truncate first. _FromDictionary and _FromSQLReader fill the backing fields directly without
' notifications, and _ToDictionary emits the same four keys. _Fields supplies the name-to-type map
' that _SanitizeDictionary forwards to the base SanitizeDictionary.
Imports System.Runtime.Serialization

Namespace DD.Stock
''' <summary>
''' STOCK_ATTRIBUTE Table DataClass [AUTO-GENERATED]
''' </summary>
''' <remarks>THIS IS AUTO-GENERATED CODE AND SHOULD NOT BE CHANGED AS IT WILL BE OVER-WRITTEN NEXT TIME THE CODE-GENERATOR RUNS
''' </remarks>
<Serializable>
<DataContract>
Public Class Stock_Attribute
    Inherits DDbase

    Private _stock_attribute_no As Integer
    Private _name As String
    Private _type As String
    Private _orderer As Integer

#Region "Constructor"


#End Region

#Region "Meta-Data"

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STOCK_ATTRIBUTE"
        End Get
    End Property

    ''' <summary>
    ''' Return a Nice Version of the ID/Primary Key
    ''' </summary>
    Public ReadOnly Property stock_attribute_no_NiceID As String
        Get
            Return stock_attribute_no.ToString()
        End Get
    End Property


    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return stock_attribute_no
        End Get
        Set(ByVal value As Object)
            ' Routed through the stock_attribute_no setter so that key changes raise
            ' PropertyHasChanged. CInt turns Nothing into 0 and throws on values that do not
            ' convert.
            stock_attribute_no = CInt(value)
        End Set
    End Property


    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "stock_attribute_no"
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
    ''' STOCK_ATTRIBUTE_NO INTEGER [Unique/PK/Identity]
    ''' </summary>
    <DataMember>
    Public Overridable Property stock_attribute_no As Integer
        Get
            Return _stock_attribute_no
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            ' The comparison uses the value returned by PropertyModify, so an unchanged result
            ' raises no notification.
            value = CInt(Me.PropertyModify("stock_attribute_no", value))
            If _stock_attribute_no <> value Then changed = True
            If changed Then
                _stock_attribute_no = value
                PropertyHasChanged("stock_attribute_no")
            End If
        End Set
    End Property

    ''' <summary>
    ''' NAME VARCHAR (255)
    ''' </summary>
    <DataMember>
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' A text longer than 255 characters keeps only its first 255, and changed is forced
            ' True. For example, 260 characters become 255, and a notification follows even if
            ' those 255 equal the stored name.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = CStr(Me.PropertyModify("name", value))
            ' Nothing differs only from a stored name. Otherwise ordinal String.Equals decides, so
            ' a case-only difference counts as a change.
            If value Is Nothing Then
                If _name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_name) Then
                changed = True
            End If
            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' TYPE VARCHAR (255)
    ''' </summary>
    <DataMember>
    Public Overridable Property [type] As String
        Get
            Return _type
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            ' The property is bracketed as [type] to escape the Visual Basic keyword, while
            ' PropertyModify, PropertyHasChanged and the dictionary keys all use the plain name
            ' type.
            value = CStr(Me.PropertyModify("type", value))
            If value Is Nothing Then
                If _type IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_type) Then
                changed = True
            End If
            If changed Then
                _type = value
                PropertyHasChanged("type")
            End If
        End Set
    End Property

    ''' <summary>
    ''' ORDERER INTEGER
    ''' </summary>
    <DataMember>
    Public Overridable Property orderer As Integer
        Get
            Return _orderer
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            ' orderer has no range check here. 0 is both its default and what a NULL column loads
            ' as.
            value = CInt(Me.PropertyModify("orderer", value))
            If _orderer <> value Then changed = True
            If changed Then
                _orderer = value
                PropertyHasChanged("orderer")
            End If
        End Set
    End Property


#End Region

#Region "Table Relationships"

#End Region

#Region "Constructors & Clone & Fields"

    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim dict = New Dictionary(Of String, System.Type)(4)

        dict("stock_attribute_no") = GetType(Integer)
        dict("name") = GetType(String)
        dict("type") = GetType(String)
        dict("orderer") = GetType(Integer)

        Return dict
    End Function

#End Region

#Region "From-Dict/To-Dict"

    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize set, every key below is read from the filtered copy returned by
        ' _SanitizeDictionary.
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim obj As Object = Nothing

        ' Keys absent from dict leave their field as it was, so a partial dictionary updates only
        ' the columns it names.
        If dict.TryGetValue("stock_attribute_no", obj) Then
            If obj Is DBNull.Value Then
                _stock_attribute_no = CInt(Nothing)
            Else
                _stock_attribute_no = CInt(obj)
            End If
        End If

        If dict.TryGetValue("name", obj) Then
            If obj Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CStr(obj)
            End If
        End If

        If dict.TryGetValue("type", obj) Then
            If obj Is DBNull.Value Then
                _type = Nothing
            Else
                _type = CStr(obj)
            End If
        End If

        If dict.TryGetValue("orderer", obj) Then
            If obj Is DBNull.Value Then
                ' DBNull.Value becomes 0 through CInt(Nothing), so after loading, a NULL orderer
                ' cannot be told apart from 0.
                _orderer = CInt(Nothing)
            Else
                _orderer = CInt(obj)
            End If
        End If

    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(4)

        ' Values go out as stored, with Nothing for unset texts rather than DBNull.Value.
        dict("stock_attribute_no") = _stock_attribute_no
        dict("name") = _name
        dict("type") = _type
        dict("orderer") = _orderer

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read, and no notifications are raised.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("stock_attribute_no", idx) Then

            If (reader.IsDBNull(idx)) Then
                _stock_attribute_no = CInt(Nothing)
            Else
                _stock_attribute_no = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("name", idx) Then

            If (reader.IsDBNull(idx)) Then
                _name = Nothing
            Else
                ' GetString is reached only after the IsDBNull check, because reading a NULL
                ' column as a string fails.
                _name = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("type", idx) Then

            If (reader.IsDBNull(idx)) Then
                _type = Nothing
            Else
                _type = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("orderer", idx) Then

            If (reader.IsDBNull(idx)) Then
                _orderer = CInt(Nothing)
            Else
                _orderer = reader.GetInt32(idx)
            End If
        End If

    End Sub
#End Region


End Class
End Namespace
