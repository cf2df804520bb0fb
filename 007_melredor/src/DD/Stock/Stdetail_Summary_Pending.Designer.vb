Imports System.Runtime.Serialization

Namespace DD.Stock
<Serializable()> <DataContract()> Public Class Stdetail_Summary_Pending
    Inherits DDbase

    Public Sub New()
    End Sub
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STDETAIL_SUMMARY_PENDING"
        End Get
    End Property
    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return summarypendingno
        End Get
        Set(value As Object)
            summarypendingno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "summarypendingno"
        End Get
    End Property
    Private _summarypendingno As Integer
    <DataMember()>
    Overridable Property summarypendingno() As Integer
        Get
            Return _summarypendingno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("summarypendingno", value)
            If _summarypendingno <> value Then
                changed = True
            End If
            If changed Then
                _summarypendingno = value
                PropertyHasChanged("summarypendingno")
            End If
        End Set
    End Property
    Public ReadOnly Property summarypendingno_NiceID As String
        Get
            Return summarypendingno.ToString
        End Get
    End Property
    Private _datum As Date?
    <DataMember()>
    Overridable Property datum() As Date?
        Get
            Return _datum
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            value = PropertyModify("datum", value)
            If Not value.HasValue Then
                If _datum.HasValue Then changed = True
            Else
                If Not value.Equals(_datum) Then
                    changed = True
                End If
            End If
            If changed Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property
    Private _stockno As Integer
    <DataMember()>
    Overridable Property stockno() As Integer
        Get
            Return _stockno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("stockno", value)
            If _stockno <> value Then
                changed = True
            End If
            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _is_new As Boolean
    <DataMember()>
    Overridable Property is_new() As Boolean
        Get
            Return _is_new
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            value = PropertyModify("is_new", value)
            If _is_new <> value Then
                changed = True
            End If
            If changed Then
                _is_new = value
                PropertyHasChanged("is_new")
            End If
        End Set
    End Property
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim Result As New Dictionary(Of String, Type)(4)
        Result.Add("summarypendingno", GetType(Integer))
        Result.Add("datum", GetType(Date?))
        Result.Add("stockno", GetType(Integer))
        Result.Add("is_new", GetType(Boolean))
        Return Result
    End Function
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim tmpCol As Object = Nothing
        If dict.TryGetValue("summarypendingno", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _summarypendingno = Nothing
            Else
                _summarypendingno = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("datum", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = tmpCol
            End If
        End If

        If dict.TryGetValue("stockno", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("is_new", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _is_new = Nothing
            Else
                _is_new = CType(tmpCol, Boolean)
            End If
        End If

    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict.Add("summarypendingno", _summarypendingno)
        dict.Add("datum", _datum)
        dict.Add("stockno", _stockno)
        dict.Add("is_new", _is_new)
        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of System.String, System.Int32))
        Dim i As Integer = -1

        If colidx.TryGetValue("summarypendingno", i) Then
            If reader.IsDBNull(i) Then
                _summarypendingno = Nothing
            Else
                _summarypendingno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("datum", i) Then
            If reader.IsDBNull(i) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_new", i) Then
            If reader.IsDBNull(i) Then
                _is_new = Nothing
            Else
                _is_new = reader.GetBoolean(i)
            End If
        End If

    End Sub

End Class

End Namespace
