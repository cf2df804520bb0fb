' Maps one DBCONVTYPE row, keyed by the integer typeno, to an object with change-tracked
' properties. Public setters pass each value through the base PropertyModify and call
' PropertyHasChanged only when the stored value changes. The three loaders instead write the
' backing fields directly, so they skip truncation, PropertyModify and change notification.
' _Fields lists the same three column names and types that the loaders and _ToDictionary use, and
' it supplies the table for the optional sanitizing step in _FromDictionary.
Imports System.Runtime.Serialization

Namespace DD.Customer

    <Serializable()> _
    <DataContract()> _
    Public Class Dbconvtype
        Inherits DDbase

        Public Sub New()

        End Sub

#Region "Properties"

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DBCONVTYPE"
            End Get
        End Property

        ''' <summary>
        ''' Setting the key goes through the typeno property rather than the field, so the value is
        ''' converted with CInt, passed through PropertyModify and can raise PropertyHasChanged;
        ''' Nothing converts to 0.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return typeno
            End Get
            Set(ByVal value As Object)
                typeno = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "typeno"
            End Get
        End Property

        Public ReadOnly Property typeno_NiceID As String
            Get
                Return typeno.ToString()
            End Get
        End Property


        Private _typeno As Int32
        <DataMember()> _
        Public Overridable Property typeno() As Int32
            Get
                Return _typeno
            End Get
            Set(ByVal value As Int32)
                Dim _changed As Boolean = False

                ' What PropertyModify returns, not the argument, is what gets compared and stored.
                value = PropertyModify("typeno", value)

                If _typeno <> value Then
                    _changed = True
                End If

                If _changed = True Then
                    _typeno = value
                    PropertyHasChanged("typeno")
                End If
            End Set
        End Property


        Private _description As String
        <DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                ' Text over the 50-character limit is cut to its first 50 characters, and the cut
                ' alone marks the value changed, so PropertyHasChanged fires even when the cut
                ' text equals what is already stored.
                If Not value Is Nothing Then
                    If value.Length > 50 Then
                        value = value.Substring(0, 50)
                        _changed = True
                    End If
                End If

                value = PropertyModify("description", value)

                ' Nothing is handled apart because Equals cannot be called on it; the string
                ' comparison is ordinal and case-sensitive, so "abc" replacing "ABC" counts as a
                ' change.
                If value Is Nothing Then
                    If Not _description Is Nothing Then _changed = True
                Else
                    If Not value.Equals(_description) Then _changed = True
                End If

                If _changed = True Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property


        Private _nota As String
        <DataMember()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                ' Same rules as description with a 255-character limit: a 300-character string
                ' keeps characters 0 through 254.
                If Not value Is Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        _changed = True
                    End If
                End If

                value = PropertyModify("nota", value)

                If value Is Nothing Then
                    If Not _nota Is Nothing Then _changed = True
                Else
                    If Not value.Equals(_nota) Then _changed = True
                End If

                If _changed = True Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property
#End Region

#Region "Fields"

        ''' <summary>
        ''' Builds a new name-to-type table on each call; its keys must match those used by the
        ''' loaders and _ToDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(3)
            fields.Add("typeno", GetType(Int32))
            fields.Add("description", GetType(String))
            fields.Add("nota", GetType(String))

            Return fields
        End Function

        Public Shared Overloads Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
#End Region
#Region "Import export"

        ''' <summary>
        ''' A missing key leaves its field as it was, and DBNull resets typeno to 0 and the strings
        ''' to Nothing. CInt converts rather than casts, so "42" becomes 42 and 2.5 rounds to 2.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim o As Object = Nothing
            If dict.TryGetValue("typeno", o) Then
                If o Is DBNull.Value Then
                    _typeno = Nothing
                Else
                    _typeno = CInt(o)
                End If
            End If
            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CStr(o)
                End If
            End If
            If dict.TryGetValue("nota", o) Then
                If o Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CStr(o)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Null strings are written as Nothing, not DBNull, and the keys are the ones
        ''' _FromDictionary reads, so passing this result back restores the same values.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim _dict As New Dictionary(Of String, Object)(3)
            _dict.Add("typeno", _typeno)
            _dict.Add("description", _description)
            _dict.Add("nota", _nota)

            Return _dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and a column absent from it leaves its
        ''' field untouched. GetInt32 and GetString expect the column to already hold that type. As
        ''' in _FromDictionary, setters are bypassed.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("typeno", i) Then
                If reader.IsDBNull(i) Then
                    _typeno = Nothing
                Else
                    _typeno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("nota", i) Then
                If reader.IsDBNull(i) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(i)
                End If
            End If

        End Sub

#End Region

    End Class

End Namespace
