Imports System.Runtime.Serialization

Namespace DD.Stock
<Serializable()> <DataContract()> Public Class Stdetail_Summary_Day
    Inherits DDbase

    Public Sub New()
    End Sub
#Region "table"
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STDETAIL_SUMMARY_DAY"
        End Get
    End Property
#End Region
#Region "Primary Key"
    'a primary key can only be one column
    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return summarydayno
        End Get
        Set(value As Object)
            summarydayno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "summarydayno"
        End Get
    End Property
#End Region
#Region "Columns"
    Private _summarydayno As Integer
    <DataMember()>
    Overridable Property summarydayno() As Integer
        Get
            Return _summarydayno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("summarydayno", value)
            If _summarydayno <> value Then
                changed = True
            End If
            If changed Then
                _summarydayno = value
                PropertyHasChanged("summarydayno")
            End If
        End Set
    End Property
    Public ReadOnly Property summarydayno_NiceID As String
        Get
            Return summarydayno.ToString
        End Get
    End Property
    Private _year_ As Integer
    <DataMember()>
    Overridable Property year_() As Integer
        Get
            Return _year_
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("year_", value)
            If _year_ <> value Then
                changed = True
            End If
            If changed Then
                _year_ = value
                PropertyHasChanged("year_")
            End If
        End Set
    End Property
    Private _month_ As Integer
    <DataMember()>
    Overridable Property month_() As Integer
        Get
            Return _month_
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("month_", value)
            If _month_ <> value Then
                changed = True
            End If
            If changed Then
                _month_ = value
                PropertyHasChanged("month_")
            End If
        End Set
    End Property
    Private _day_ As Integer
    <DataMember()>
    Overridable Property day_() As Integer
        Get
            Return _day_
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("day_", value)
            If _day_ <> value Then
                changed = True
            End If
            If changed Then
                _day_ = value
                PropertyHasChanged("day_")
            End If
        End Set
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
    Private _quantity As Decimal
    <DataMember()>
    Overridable Property quantity() As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (value > MaxValuePrecisionScale(18, 4)) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(18, 4) 'value too high
                End If
            End If
            If (value < MinValuePrecisionScale(18, 4)) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(18, 4) 'value too low
                End If
            End If
            value = PropertyModify("quantity", value)
            If _quantity <> value Then
                changed = True
            End If
            If changed Then
                _quantity = value
                PropertyHasChanged("quantity")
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
    Private _warehouseno As Integer
    <DataMember()>
    Overridable Property warehouseno() As Integer
        Get
            Return _warehouseno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("warehouseno", value)
            If _warehouseno <> value Then
                changed = True
            End If
            If changed Then
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property
    Private _module_ As String
    <DataMember()>
    Overridable Property module_() As String
        Get
            Return _module_
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("module_", value)
            If value Is Nothing Then
                If _module_ IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_module_) Then
                    changed = True
                End If
            End If
            If changed Then
                _module_ = value
                PropertyHasChanged("module_")
            End If
        End Set
    End Property
#End Region
#Region "Sanitize"
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim Result As New Dictionary(Of String, Type)(9)
        Result.Add("summarydayno", GetType(Integer))
        Result.Add("year_", GetType(Integer))
        Result.Add("month_", GetType(Integer))
        Result.Add("day_", GetType(Integer))
        Result.Add("datum", GetType(Date?))
        Result.Add("quantity", GetType(Decimal))
        Result.Add("stockno", GetType(Integer))
        Result.Add("warehouseno", GetType(Integer))
        Result.Add("module", GetType(String))
        Return Result
    End Function
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
#End Region
#Region "Dictionary"
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim tmpCol As Object = Nothing
        If dict.TryGetValue("summarydayno", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _summarydayno = Nothing
            Else
                _summarydayno = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("year_", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _year_ = Nothing
            Else
                _year_ = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("month_", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _month_ = Nothing
            Else
                _month_ = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("day_", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _day_ = Nothing
            Else
                _day_ = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("datum", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = tmpCol
            End If
        End If

        If dict.TryGetValue("quantity", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _quantity = Nothing
            Else
                _quantity = CType(tmpCol, Decimal)
            End If
        End If

        If dict.TryGetValue("stockno", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("warehouseno", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = CType(tmpCol, Integer)
            End If
        End If

        If dict.TryGetValue("module", tmpCol) Then
            If tmpCol Is DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = CType(tmpCol, String)
            End If
        End If

    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(9)
        dict.Add("summarydayno", _summarydayno)
        dict.Add("year_", _year_)
        dict.Add("month_", _month_)
        dict.Add("day_", _day_)
        dict.Add("datum", _datum)
        dict.Add("quantity", _quantity)
        dict.Add("stockno", _stockno)
        dict.Add("warehouseno", _warehouseno)
        dict.Add("module", _module_)
        Return dict
    End Function

#End Region
#Region "SQLReader"
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of System.String, System.Int32))
        Dim i As Integer = -1

        If colidx.TryGetValue("summarydayno", i) Then
            If reader.IsDBNull(i) Then
                _summarydayno = Nothing
            Else
                _summarydayno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("year_", i) Then
            If reader.IsDBNull(i) Then
                _year_ = Nothing
            Else
                _year_ = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("month_", i) Then
            If reader.IsDBNull(i) Then
                _month_ = Nothing
            Else
                _month_ = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("day_", i) Then
            If reader.IsDBNull(i) Then
                _day_ = Nothing
            Else
                _day_ = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("datum", i) Then
            If reader.IsDBNull(i) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("quantity", i) Then
            If reader.IsDBNull(i) Then
                _quantity = Nothing
            Else
                _quantity = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(18, 4))
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("warehouseno", i) Then
            If reader.IsDBNull(i) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("module", i) Then
            If reader.IsDBNull(i) Then
                _module_ = Nothing
            Else
                _module_ = reader.GetString(i)
            End If
        End If
    End Sub
#End Region
End Class

End Namespace
