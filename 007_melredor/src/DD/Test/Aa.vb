' Data class for table AA, holding an integer key ttpkey, an integer a1 and a boolean b1,
' serialisable through DataContract. Each property setter passes the value through PropertyModify
' and calls PropertyHasChanged only when the stored value actually differs. The dictionary and
' reader loaders write the backing fields directly, bypassing that change tracking. _Fields gives
' the name and type map used to sanitise incoming dictionaries.
Imports System.Runtime.Serialization
Namespace DD.Test
<Serializable>
<DataContract>
Public Class Aa
    Inherits DDbase

    Private _ttpkey As Integer
    Private _a1 As Integer
    Private _b1 As Boolean

    ''' <summary>
    ''' IgnoreDataMember keeps table metadata out of the serialised payload; only the DataMember
    ''' properties are written.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "AA"
        End Get
    End Property

    ''' <summary>
    ''' Generic access to the key goes through ttpkey, so setting it runs the same change tracking.
    ''' CInt converts values such as a Long or a numeric string and throws on non-numeric input.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return ttpkey
        End Get
        Set(value As Object)
            ttpkey = CInt(value)
        End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "ttpkey"
        End Get
    End Property

    ''' <summary>
    ''' Not a DataMember, so it is never serialised.
    ''' </summary>
    Public ReadOnly Property ttpkey_NiceID As String
        Get
            Return ttpkey.ToString()
        End Get
    End Property

    <DataMember>
    Public Overridable Property ttpkey As Integer
        Get
            Return _ttpkey
        End Get
        Set(value As Integer)
            ' PropertyModify may replace the incoming value before the comparison. Setting 5 over
            ' a stored 5 raises no change notification.
            Dim changed As Boolean = False
            value = CInt(PropertyModify("ttpkey", value))
            If _ttpkey <> value Then changed = True
            If changed Then
                _ttpkey = value
                PropertyHasChanged("ttpkey")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property a1 As Integer
        Get
            Return _a1
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = CInt(PropertyModify("a1", value))
            If _a1 <> value Then changed = True
            If changed Then
                _a1 = value
                PropertyHasChanged("a1")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property b1 As Boolean
        Get
            Return _b1
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            value = CBool(PropertyModify("b1", value))
            If _b1 <> value Then changed = True
            If changed Then
                _b1 = value
                PropertyHasChanged("b1")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 3 matches the three columns listed.
        Dim fields As New Dictionary(Of String, Type)(3)
        fields("ttpkey") = GetType(Integer)
        fields("a1") = GetType(Integer)
        fields("b1") = GetType(Boolean)
        Return fields
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Without sanitising, values go straight into CInt and CBool, so an unconvertible value
        ' throws.
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim v As Object = Nothing
        ' A missing key leaves the field unchanged, while DBNull resets it. For example, {"a1":
        ' DBNull} sets _a1 to 0 and leaves ttpkey and b1 as they were.
        If dict.TryGetValue("ttpkey", v) Then
            If v Is DBNull.Value Then
                _ttpkey = 0
            Else
                _ttpkey = CInt(v)
            End If
        End If
        If dict.TryGetValue("a1", v) Then
            If v Is DBNull.Value Then
                _a1 = 0
            Else
                _a1 = CInt(v)
            End If
        End If
        If dict.TryGetValue("b1", v) Then
            If v Is DBNull.Value Then
                _b1 = False
            Else
                _b1 = CBool(v)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always emits all three fields with plain values, never DBNull, so stored defaults appear as
    ''' 0 and False.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
        d("ttpkey") = _ttpkey
        d("a1") = _a1
        d("b1") = _b1
        Return d
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns absent from the result set are
    ''' skipped. GetInt32 and GetBoolean read typed values, so a column of another type throws
    ''' instead of converting as the CInt path does.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("ttpkey", idx) Then
            ' A null column becomes the type default: 0 for the integers and False for b1.
            If reader.IsDBNull(idx) Then
                _ttpkey = 0
            Else
                _ttpkey = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("a1", idx) Then
            If reader.IsDBNull(idx) Then
                _a1 = 0
            Else
                _a1 = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("b1", idx) Then
            If reader.IsDBNull(idx) Then
                _b1 = False
            Else
                _b1 = reader.GetBoolean(idx)
            End If
        End If
    End Sub

End Class
End Namespace
