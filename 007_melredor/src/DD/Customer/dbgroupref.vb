' Maps one row of the DBGROUPREF table to a change-tracking object with an integer id and two text
' columns. Each setter runs the value through the base class's PropertyModify, cuts text to 255
' characters and calls PropertyHasChanged only when the stored field actually changes.
' _FromSQLReader and _FromDictionary fill the backing fields directly without raising notices, and
' _ToDictionary writes them back under the same column names.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer
<Serializable()>
<DataContractAttribute()>
Public Class Dbgroupref
    Inherits DDBase

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBGROUPREF"
        End Get
    End Property

    ''' <summary>
    ''' Writes go through the id setter after CInt conversion, so assigning the key is tracked as an
    ''' edit of id. Reads return id boxed as Object.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As System.Object
        Get
            Return id
        End Get
        Set(ByVal value As System.Object)
            id = CInt(value)
        End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "id"
        End Get
    End Property

    Public ReadOnly Property id_NiceID() As String
        Get
            Return id.ToString
        End Get
    End Property

    'id
    Private _id As Integer

    <DataMember>
    Public Overridable Property id() As System.Int32
        Get
            Return _id
        End Get
        Set(ByVal Value As System.Int32)
            Dim markAsChanged As Boolean = False
            ' Comparison and storage use what PropertyModify returns. An id that ends up equal to
            ' the stored one raises no notice.
            Value = MyBase.PropertyModify("id", Value)
            If _id <> Value Then markAsChanged = True

            If markAsChanged = True Then
                _id = Value

                MyBase.PropertyHasChanged("id")
            End If
        End Set
    End Property

    'description
    Private _description As String

    <DataMember>
    Public Overridable Property description() As System.String
        Get
            Return _description
        End Get
        Set(ByVal Value As System.String)
            Dim markAsChanged As Boolean = False
            'Character limit
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                ' Example: a 300-character string keeps its first 255. The flag is forced on, so a
                ' notice fires even if the cut text matches what is stored.
                Value = Value.Substring(0, 255)
                markAsChanged = True
            End If
            Value = MyBase.PropertyModify("description", Value)
            ' Nothing is a change only when text was stored before. Otherwise the ordinal,
            ' case-sensitive String.Equals decides.
            If Value Is Nothing Then
                If (_description IsNot Nothing) Then markAsChanged = True
            ElseIf Not Value.Equals(_description) Then
                markAsChanged = True
            End If

            If markAsChanged = True Then
                _description = Value

                MyBase.PropertyHasChanged("description")
            End If
        End Set
    End Property

    'nota
    Private _nota As String

    <DataMember>
    Public Overridable Property nota() As System.String
        Get
            Return _nota
        End Get
        Set(ByVal Value As System.String)
            Dim markAsChanged As Boolean = False
            'Character limit
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                ' nota keeps the same 255-character limit and change test as description.
                Value = Value.Substring(0, 255)
                markAsChanged = True
            End If
            Value = MyBase.PropertyModify("nota", Value)
            If Value Is Nothing Then
                If (_nota IsNot Nothing) Then markAsChanged = True
            ElseIf Not Value.Equals(_nota) Then
                markAsChanged = True
            End If

            If markAsChanged = True Then
                _nota = Value

                MyBase.PropertyHasChanged("nota")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Field map used by _SanitizeDictionary. Its three names match the keys that the dictionary
    ''' methods read and write.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(3)
        fields("id") = GetType(System.Int32)
        fields("description") = GetType(System.String)
        fields("nota") = GetType(System.String)
        Return fields
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDBase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' A missing key keeps the field's current value, and DBNull clears it (id becomes 0). Values
    ''' go straight to the backing fields, so no truncation or change notice happens. With sanitize
    ''' set, the input is first filtered through _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize = True Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim objVal As Object = Nothing
        If dict.TryGetValue("id", objVal) Then
            If objVal Is DBNull.Value Then
                _id = Nothing
            Else
                _id = CInt(objVal)
            End If
        End If
        If dict.TryGetValue("description", objVal) Then
            If objVal Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(objVal)
            End If
        End If
        If dict.TryGetValue("nota", objVal) Then
            If objVal Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CStr(objVal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Output keys match those read by _FromDictionary, so a dictionary made here can be fed back
    ''' in.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ht As New Dictionary(Of String, Object)(3)
        ht("id") = _id
        ht("description") = _description
        ht("nota") = _nota
        Return ht
    End Function

    ''' <summary>
    ''' Looks up each column by name in colidx. A column absent from the result set leaves its field
    ''' untouched, and DBNull clears it.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim fieldIDX As Integer = 0
        If colidx.TryGetValue("id", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _id = Nothing
            Else
                _id = reader.GetInt32(fieldIDX)
            End If
        End If
        If colidx.TryGetValue("description", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _description = Nothing
            Else
                _description = reader.GetString(fieldIDX)
            End If
        End If
        If colidx.TryGetValue("nota", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(fieldIDX)
            End If
        End If
    End Sub

End Class
End Namespace
