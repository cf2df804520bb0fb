Imports System.Runtime.Serialization

Namespace DD.GL
<Serializable()>
<DataContract()>
Public Class Gl_Summary_Day
    Inherits DDbase

#Region "    Boilerplate Generated"


    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "GL_SUMMARY_DAY"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "glsummaryday_no"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return glsummaryday_no
        End Get
        Set(value As Object)
            glsummaryday_no = CInt(value)
        End Set
    End Property

    Public ReadOnly Property glsummaryday_no_NiceID As String
        Get
            Return glsummaryday_no.ToString
        End Get
    End Property
    Private _glsummaryday_no As Integer
    <DataMember()>
    Public Overridable Property glsummaryday_no() As Integer
        Get
            Return _glsummaryday_no
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("glsummaryday_no", value)
            If _glsummaryday_no <> value Then changed = True
            If changed Then
                _glsummaryday_no = value
                PropertyHasChanged("glsummaryday_no")
            End If
        End Set
    End Property

    Private _accountno As Integer
    <DataMember()>
    Public Overridable Property accountno() As Integer
        Get
            Return _accountno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("accountno", value)
            If _accountno <> value Then changed = True
            If changed Then
                _accountno = value
                PropertyHasChanged("accountno")
            End If
        End Set
    End Property

    Private _debit As Decimal
    <DataMember()>
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If value > MaxValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(14, 2)
            End If
            If value < MinValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(14, 2)
            End If

            value = Me.PropertyModify("debit", value)
            If _debit <> value Then changed = True
            If changed Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property

    Private _credit As Decimal
    <DataMember()>
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If value > MaxValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(14, 2)
            End If
            If value < MinValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(14, 2)
            End If

            value = Me.PropertyModify("credit", value)
            If _credit <> value Then changed = True
            If changed Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property

    Private _gldate As DateTime?
    <DataMember()>
    Public Overridable Property gldate() As DateTime?
        Get
            Return _gldate
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False

            value = Me.PropertyModify("gldate", value)
            If Not value.HasValue Then
                If _gldate.HasValue Then changed = True
            ElseIf Not value.Equals(_gldate) Then
                changed = True
            End If
            If changed Then
                _gldate = value
                PropertyHasChanged("gldate")
            End If
        End Set
    End Property

    Private _year_ As Integer
    <DataMember()>
    Public Overridable Property year_() As Integer
        Get
            Return _year_
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("year_", value)
            If _year_ <> value Then changed = True
            If changed Then
                _year_ = value
                PropertyHasChanged("year_")
            End If
        End Set
    End Property

    Private _month_ As Integer
    <DataMember()>
    Public Overridable Property month_() As Integer
        Get
            Return _month_
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("month_", value)
            If _month_ <> value Then changed = True
            If changed Then
                _month_ = value
                PropertyHasChanged("month_")
            End If
        End Set
    End Property

    Private _day_ As Integer
    <DataMember()>
    Public Overridable Property day_() As Integer
        Get
            Return _day_
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("day_", value)
            If _day_ <> value Then changed = True
            If changed Then
                _day_ = value
                PropertyHasChanged("day_")
            End If
        End Set
    End Property

    Private _vatno As Integer
    <DataMember()>
    Public Overridable Property vatno() As Integer
        Get
            Return _vatno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("vatno", value)
            If _vatno <> value Then changed = True
            If changed Then
                _vatno = value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property

    Private _vatrekonno As Integer
    <DataMember()>
    Public Overridable Property vatrekonno() As Integer
        Get
            Return _vatrekonno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("vatrekonno", value)
            If _vatrekonno <> value Then changed = True
            If changed Then
                _vatrekonno = value
                PropertyHasChanged("vatrekonno")
            End If
        End Set
    End Property

    Private _vatamount As Decimal
    <DataMember()>
    Public Overridable Property vatamount() As Decimal
        Get
            Return _vatamount
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If

            value = Me.PropertyModify("vatamount", value)
            If _vatamount <> value Then changed = True
            If changed Then
                _vatamount = value
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property

    Private _max_auditno As Integer
    <DataMember()>
    Public Overridable Property max_auditno() As Integer
        Get
            Return _max_auditno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("max_auditno", value)
            If _max_auditno <> value Then changed = True
            If changed Then
                _max_auditno = value
                PropertyHasChanged("max_auditno")
            End If
        End Set
    End Property

    Private _last_modified As DateTime?
    <DataMember()>
    Public Overridable Property last_modified() As DateTime?
        Get
            Return _last_modified
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False

            value = Me.PropertyModify("last_modified", value)
            If Not value.HasValue Then
                If _last_modified.HasValue Then changed = True
            ElseIf Not value.Equals(_last_modified) Then
                changed = True
            End If
            If changed Then
                _last_modified = value
                PropertyHasChanged("last_modified")
            End If
        End Set
    End Property

    Private _branchno As Integer
    <DataMember()>
    Public Overridable Property branchno() As Integer
        Get
            Return _branchno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("branchno", value)
            If _branchno <> value Then changed = True
            If changed Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    Private _projectno As Integer
    <DataMember()>
    Public Overridable Property projectno() As Integer
        Get
            Return _projectno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False

            value = Me.PropertyModify("projectno", value)
            If _projectno <> value Then changed = True
            If changed Then
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property


    '  ----- Do not edit below this line ------

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim D As New Dictionary(Of String, Type)(15)

        D("glsummaryday_no") = GetType(Integer)
        D("accountno") = GetType(Integer)
        D("debit") = GetType(Decimal)
        D("credit") = GetType(Decimal)
        D("gldate") = GetType(DateTime?)
        D("year_") = GetType(Integer)
        D("month_") = GetType(Integer)
        D("day_") = GetType(Integer)
        D("vatno") = GetType(Integer)
        D("vatrekonno") = GetType(Integer)
        D("vatamount") = GetType(Decimal)
        D("max_auditno") = GetType(Integer)
        D("last_modified") = GetType(DateTime?)
        D("branchno") = GetType(Integer)
        D("projectno") = GetType(Integer)
        Return D
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim tmp As Object = Nothing
        If dict.TryGetValue("glsummaryday_no", tmp) Then
            If tmp Is DBNull.Value Then
                _glsummaryday_no = 0
            Else
                _glsummaryday_no = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("accountno", tmp) Then
            If tmp Is DBNull.Value Then
                _accountno = 0
            Else
                _accountno = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("debit", tmp) Then
            If tmp Is DBNull.Value Then
                _debit = 0
            Else
                _debit = CDec(tmp)
            End If
        End If
        If dict.TryGetValue("credit", tmp) Then
            If tmp Is DBNull.Value Then
                _credit = 0
            Else
                _credit = CDec(tmp)
            End If
        End If
        If dict.TryGetValue("gldate", tmp) Then
            If tmp Is DBNull.Value Then
                _gldate = Nothing
            Else
                Dim typedval As DateTime? = Nothing
                _gldate = If(tmp Is Nothing, typedval, CType(tmp, DateTime?))
            End If
        End If
        If dict.TryGetValue("year_", tmp) Then
            If tmp Is DBNull.Value Then
                _year_ = 0
            Else
                _year_ = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("month_", tmp) Then
            If tmp Is DBNull.Value Then
                _month_ = 0
            Else
                _month_ = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("day_", tmp) Then
            If tmp Is DBNull.Value Then
                _day_ = 0
            Else
                _day_ = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("vatno", tmp) Then
            If tmp Is DBNull.Value Then
                _vatno = 0
            Else
                _vatno = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("vatrekonno", tmp) Then
            If tmp Is DBNull.Value Then
                _vatrekonno = 0
            Else
                _vatrekonno = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("vatamount", tmp) Then
            If tmp Is DBNull.Value Then
                _vatamount = 0
            Else
                _vatamount = CDec(tmp)
            End If
        End If
        If dict.TryGetValue("max_auditno", tmp) Then
            If tmp Is DBNull.Value Then
                _max_auditno = 0
            Else
                _max_auditno = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("last_modified", tmp) Then
            If tmp Is DBNull.Value Then
                _last_modified = Nothing
            Else
                Dim typedval As DateTime? = Nothing
                _last_modified = If(tmp Is Nothing, typedval, CType(tmp, DateTime?))
            End If
        End If
        If dict.TryGetValue("branchno", tmp) Then
            If tmp Is DBNull.Value Then
                _branchno = 0
            Else
                _branchno = CInt(tmp)
            End If
        End If
        If dict.TryGetValue("projectno", tmp) Then
            If tmp Is DBNull.Value Then
                _projectno = 0
            Else
                _projectno = CInt(tmp)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(15)
        dict.Add("glsummaryday_no", _glsummaryday_no)
        dict.Add("accountno", _accountno)
        dict.Add("debit", _debit)
        dict.Add("credit", _credit)
        dict.Add("gldate", _gldate)
        dict.Add("year_", _year_)
        dict.Add("month_", _month_)
        dict.Add("day_", _day_)
        dict.Add("vatno", _vatno)
        dict.Add("vatrekonno", _vatrekonno)
        dict.Add("vatamount", _vatamount)
        dict.Add("max_auditno", _max_auditno)
        dict.Add("last_modified", _last_modified)
        dict.Add("branchno", _branchno)
        dict.Add("projectno", _projectno)
        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("glsummaryday_no", i) Then
            If reader.IsDBNull(i) Then
                _glsummaryday_no = 0
            Else
                _glsummaryday_no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("accountno", i) Then
            If reader.IsDBNull(i) Then
                _accountno = 0
            Else
                _accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("debit", i) Then
            If reader.IsDBNull(i) Then
                _debit = 0
            Else
                _debit = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("credit", i) Then
            If reader.IsDBNull(i) Then
                _credit = 0
            Else
                _credit = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("gldate", i) Then
            If reader.IsDBNull(i) Then
                _gldate = Nothing
            Else
                _gldate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("year_", i) Then
            If reader.IsDBNull(i) Then
                _year_ = 0
            Else
                _year_ = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("month_", i) Then
            If reader.IsDBNull(i) Then
                _month_ = 0
            Else
                _month_ = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("day_", i) Then
            If reader.IsDBNull(i) Then
                _day_ = 0
            Else
                _day_ = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatno", i) Then
            If reader.IsDBNull(i) Then
                _vatno = 0
            Else
                _vatno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatrekonno", i) Then
            If reader.IsDBNull(i) Then
                _vatrekonno = 0
            Else
                _vatrekonno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatamount", i) Then
            If reader.IsDBNull(i) Then
                _vatamount = 0
            Else
                _vatamount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("max_auditno", i) Then
            If reader.IsDBNull(i) Then
                _max_auditno = 0
            Else
                _max_auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("last_modified", i) Then
            If reader.IsDBNull(i) Then
                _last_modified = Nothing
            Else
                _last_modified = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = 0
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("projectno", i) Then
            If reader.IsDBNull(i) Then
                _projectno = 0
            Else
                _projectno = reader.GetInt32(i)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
