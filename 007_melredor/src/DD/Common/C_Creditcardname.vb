' Holds one row of the C_CREDITCARDNAME table on top of DDbase as an Int32 key, creditcardno, and
' two text columns. Values arrive by one of two paths. The property setters cut text to 255
' characters, pass each value through PropertyModify, and call PropertyHasChanged only when
' something changed. _FromDictionary and _FromSQLReader instead write the backing fields directly,
' with none of those steps. _ToDictionary emits the same three keys that _Fields lists, so its
' output can be loaded back through _FromDictionary.
Imports melredor.DD
Imports System.ComponentModel.DataAnnotations
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports melredor.Component
Imports System.ComponentModel
Imports melredor.utility
Imports melredor.DD.Entity
Namespace DD.Common
'// Add class C_Creditcardname
<Serializable()>
<DataContract()>
Public Class C_Creditcardname
    Inherits DDbase

    ''' <summary>
    ''' Kept out of data-contract serialization, as are the key and key-column members, so only the
    ''' DataMember columns are serialized.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "C_CREDITCARDNAME"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return creditcardno
        End Get
        Set(value As Object)
            ' Assigns through the creditcardno property rather than the field, converting the
            ' Object to Int32. A key set here therefore goes through PropertyModify and change
            ' notification.
            creditcardno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "creditcardno"
        End Get
    End Property

    ''' <summary>
    ''' Has no DataMember attribute, so the class's DataContract leaves it out. It is the key as
    ''' text: a key of 42 gives "42".
    ''' </summary>
    Public ReadOnly Property creditcardno_NiceID As String
        Get
            Return creditcardno.ToString()
        End Get
    End Property

    Private _creditcardno As Int32
    <DataMember()>
    Public Overridable Property creditcardno() As Int32
        Get
            Return _creditcardno
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            ' PropertyModify may replace the incoming value, and the comparison below uses its
            ' result rather than what the caller passed.
            Value = PropertyModify("creditcardno", Value)

            If _creditcardno <> Value Then _mod = True
            If _mod Then
                _creditcardno = Value
                PropertyHasChanged("creditcardno")
            End If

        End Set
    End Property
    Private _cardname As String
    <DataMember()>
    Public Overridable Property cardname() As String
        Get
            Return _cardname
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' Truncation happens before PropertyModify and marks the value as modified by itself.
            ' So a 300-character string whose first 255 characters match the stored text still
            ' raises PropertyHasChanged.
            If Not Value Is Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                _mod = True
            End If
            Value = PropertyModify("cardname", Value)

            If Value Is Nothing Then
                If Not _cardname Is Nothing Then _mod = True
            Else
                ' String.Equals is ordinal and case-sensitive, so a change of letter case alone
                ' counts as a change. Nothing and an empty string also differ.
                If Not Value.Equals(_cardname) Then _mod = True
            End If
            If _mod Then
                _cardname = Value
                PropertyHasChanged("cardname")
            End If

        End Set
    End Property
    Private _nota As String
    <DataMember()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal Value As String)
            Dim _mod As Boolean = False
            ' Same 255-character limit and change rules as cardname.
            If Not Value Is Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                _mod = True
            End If
            Value = PropertyModify("nota", Value)

            If Value Is Nothing Then
                If Not _nota Is Nothing Then _mod = True
            Else
                If Not Value.Equals(_nota) Then _mod = True
            End If
            If _mod Then
                _nota = Value
                PropertyHasChanged("nota")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Maps each column name to its CLR type for DDbase.SanitizeDictionary. A new dictionary, sized
    ''' for its three entries, is built on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(3)
        d("creditcardno") = GetType(Int32)
        d("cardname") = GetType(String)
        d("nota") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' DirectCast throws InvalidCastException unless the base helper returns a Dictionary(Of
        ' String, Object).
        Return DirectCast(DDbase.SanitizeDictionary(_Fields(), dict), Dictionary(Of String, Object))
    End Function


    ''' <summary>
    ''' Bulk load that skips truncation, PropertyModify and PropertyHasChanged. A key missing from
    ''' dict leaves its field unchanged. DBNull becomes 0 for the key and Nothing for the text.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If (sanitize) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim o As Object = Nothing
        If (dict.TryGetValue("creditcardno", o)) Then
            If (o Is DBNull.Value) Then
                _creditcardno = CType(0, Int32)
            Else
                ' CType follows VB conversion rules, so the string "12" becomes 12, and a value
                ' that cannot convert throws.
                _creditcardno = CType(o, Int32)
            End If
        End If
        If (dict.TryGetValue("cardname", o)) Then
            If (o Is DBNull.Value) Then
                _cardname = CType(Nothing, String)
            Else
                _cardname = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("nota", o)) Then
            If (o Is DBNull.Value) Then
                _nota = CType(Nothing, String)
            Else
                _nota = CType(o, String)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Text stored as Nothing is emitted as Nothing, not DBNull.Value. _FromDictionary reads either
    ''' form back as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(3)
        d("creditcardno") = _creditcardno
        d("cardname") = _cardname
        d("nota") = _nota
        Return d
    End Function


    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns absent from it are skipped and keep
    ''' their current values. GetInt32 and GetString expect each column to already hold that type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = Nothing
        If (colidx.TryGetValue("creditcardno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _creditcardno = CType(0, Int32)
            Else
                _creditcardno = reader.GetInt32(idx)
            End If
        End If
        If (colidx.TryGetValue("cardname", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _cardname = CType(Nothing, String)
            Else
                _cardname = reader.GetString(idx)
            End If
        End If
        If (colidx.TryGetValue("nota", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _nota = CType(Nothing, String)
            Else
                _nota = reader.GetString(idx)
            End If
        End If
    End Sub
End Class
End Namespace
