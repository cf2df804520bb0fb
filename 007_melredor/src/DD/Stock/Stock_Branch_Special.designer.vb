Imports System.ComponentModel

Namespace DD.Stock
<Serializable(), _
 Runtime.Serialization.DataContractAttribute()> _
Public Class Stock_Branch_Special
    Inherits DDbase

#Region "Schema"
    <Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STOCK_BRANCH_SPECIAL"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public Overrides Property __primarykey As Object
        Get
            Return brspecialno
        End Get
        Set(value As Object)
            brspecialno = value
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "brspecialno"
        End Get
    End Property
    Public ReadOnly Property brspecialno_NiceID As String
        Get
            Return brspecialno.ToString
        End Get
    End Property
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property brspecialno() As Integer
        Get
            Return _brspecialno
        End Get
        Set(ByVal value As Integer)
            Dim _changed As Boolean = False
            Dim temp As Object
            '                           If the new value is different to the current value

            temp = value
            temp = PropertyModify("brspecialno", temp)
            value = temp
            value = temp

            If _brspecialno <> value Then
                _changed = True
            End If
            If _changed Then
                _brspecialno = value
                PropertyHasChanged("brspecialno")
            End If
        End Set
    End Property
    Private _brspecialno As Integer

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property unitno() As Nullable(Of Integer)
        Get
            Return _unitno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim _changed As Boolean = False

            '                           If the new value is different to the current value

            Dim temp As Object
            temp = value
            temp = PropertyModify("unitno", temp)
            value = temp
            value = temp

            If value Is Nothing Then
                If _unitno IsNot Nothing Then
                    _changed = True
                End If
            Else

                If Not value.Equals(_unitno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If (Not _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value)) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stock_Branch_Special]", value))
                    End If
                End If
                _Unit = Nothing
                _unitno = value

                PropertyHasChanged("unitno")
            End If
        End Set
    End Property
    Private _unitno As Nullable(Of Integer)

    <Runtime.Serialization.IgnoreDataMemberAttribute(), _
     Browsable(True), _
     Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Unit() As Global.melredor.Stock.Stock_Unit_Price
        Get
            If Not _unitno.HasValue Then Return Nothing
            If _Unit Is Nothing Then
                If __AutoLoad Then
                    loadUnit()
                Else
                    Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
                End If
            End If
            Return _Unit
        End Get
    End Property
    Private _Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing
    Public ReadOnly Property unitno_NiceID() As String
        Get
            If Not unitno.HasValue Then
                Return Nothing
            End If
            Return unitno.ToString
        End Get
    End Property
    Public Function isloadedUnit() As Boolean
        If _Unit Is Nothing Then
            Return False
        End If
        Return True
    End Function
    Public Sub unloadUnit()
        _Unit = Nothing
    End Sub
    Public Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx As MelreDorContext
        _ddx = Me._ddx
        If _ddx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadUnit")
        End If
        If _unitno Is Nothing Then
            _Unit = Nothing
            Exit Sub
        End If
        If Not (_Unit Is Nothing) Then
            If reload = False Then
                If (Not _Unit Is Nothing) AndAlso CType(_Unit, DD.Stock.Stock_Unit_Price).__primarykey <> _unitno Then
                    GoTo DoLoad
                End If
                Exit Sub
            Else
                GoTo DoLoad
            End If
        End If
DoLoad:
        If cached Then
            _Unit = _ddx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
        Else
            _Unit = _ddx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
        End If
    End Sub
    Public Sub setUnit(ByVal ob As Global.melredor.Stock.Stock_Unit_Price)
        Dim _changed As Boolean = False
        If isloadedUnit Then
            If Not Unit Is ob Then _changed = True
        Else
            _changed = True
        End If
        _Unit = ob
        If ob Is Nothing Then
            _unitno = Nothing
        Else
            If _unitno IsNot Nothing AndAlso _unitno = (CType(ob, DD.Stock.Stock_Unit_Price)).__primarykey Then
                _changed = False
            Else
                _unitno = Convert.ToInt32(CType(ob, DD.Stock.Stock_Unit_Price).__primarykey)
                _changed = True
            End If
        End If
        If _changed Then
            PropertyHasChanged("unitno")
        End If
    End Sub

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim _changed As Boolean = False

            '                           If the new value is different to the current value

            Dim temp As Object
            temp = value
            temp = PropertyModify("branchno", temp)
            value = temp
            value = temp

            If value Is Nothing Then
                If _branchno IsNot Nothing Then
                    _changed = True
                End If
            Else

                If Not value.Equals(_branchno) Then
                    _changed = True
                End If
            End If
            If _changed Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If (Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value)) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Stock_Branch_Special]", value))
                    End If
                End If
                _Branch = Nothing
                _branchno = value

                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _branchno As Nullable(Of Integer)

    <Runtime.Serialization.IgnoreDataMemberAttribute(), _
     Newtonsoft.Json.JsonIgnore(), _
     Browsable(True)> _
    Public Overridable ReadOnly Property Branch() As Global.melredor.Common.C_Branches
        Get
            If Not _branchno.HasValue Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property
    Private _Branch As Global.melredor.Common.C_Branches = Nothing
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If Not branchno.HasValue Then
                Return Nothing
            End If
            Return branchno.ToString
        End Get
    End Property
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then
            Return False
        End If
        Return True
    End Function
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx As MelreDorContext
        _ddx = Me._ddx
        If _ddx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
            Exit Sub
        End If
        If Not (_Branch Is Nothing) Then
            If reload = False Then
                If (Not _Branch Is Nothing) AndAlso CType(_Branch, DD.Common.C_Branches).__primarykey <> _branchno Then
                    GoTo DoLoad
                End If
                Exit Sub
            Else
                GoTo DoLoad
            End If
        End If
DoLoad:
        If cached Then
            _Branch = _ddx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = _ddx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
        End If
    End Sub
    Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
        Dim _changed As Boolean = False
        If isloadedBranch Then
            If Not Branch Is ob Then _changed = True
        Else
            _changed = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno IsNot Nothing AndAlso _branchno = (CType(ob, DD.Common.C_Branches)).__primarykey Then
                _changed = False
            Else
                _branchno = Convert.ToInt32(CType(ob, DD.Common.C_Branches).__primarykey)
                _changed = True
            End If
        End If
        If _changed Then
            PropertyHasChanged("branchno")
        End If
    End Sub

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property special_begin() As Nullable(Of Date)
        Get
            Return _special_begin
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim _changed As Boolean = False

            '                           If the new value is different to the current value

            Dim temp As Object
            temp = value
            temp = PropertyModify("special_begin", temp)
            value = temp
            value = temp

            If value Is Nothing Then
                If _special_begin IsNot Nothing Then
                    _changed = True
                End If
            Else

                If Not value.Equals(_special_begin) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _special_begin = value
                PropertyHasChanged("special_begin")
            End If
        End Set
    End Property
    Private _special_begin As Nullable(Of Date)

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property special_end() As Nullable(Of Date)
        Get
            Return _special_end
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim _changed As Boolean = False

            '                           If the new value is different to the current value

            Dim temp As Object
            temp = value
            temp = PropertyModify("special_end", temp)
            value = temp
            value = temp

            If value Is Nothing Then
                If _special_end IsNot Nothing Then
                    _changed = True
                End If
            Else

                If Not value.Equals(_special_end) Then
                    _changed = True
                End If
            End If
            If _changed Then
                _special_end = value
                PropertyHasChanged("special_end")
            End If
        End Set
    End Property
    Private _special_end As Nullable(Of Date)

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property special_exc() As Decimal
        Get
            Return _special_exc
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False

            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If
            '                           If the new value is different to the current value

            Dim temp As Object
            temp = value
            temp = PropertyModify("special_exc", temp)
            value = temp
            value = temp


            If _special_exc <> value Then
                _changed = True
            End If
            If _changed Then
                _special_exc = value
                PropertyHasChanged("special_exc")
            End If
        End Set
    End Property
    Private _special_exc As Decimal

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property special_inc() As Decimal
        Get
            Return _special_inc
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False

            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If
            '                           If the new value is different to the current value

            Dim temp As Object
            temp = value
            temp = PropertyModify("special_inc", temp)
            value = temp
            value = temp


            If _special_inc <> value Then
                _changed = True
            End If
            If _changed Then
                _special_inc = value
                PropertyHasChanged("special_inc")
            End If
        End Set
    End Property
    Private _special_inc As Decimal


    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim _ret As New Dictionary(Of String, Type)(7)
        _ret.Add("brspecialno", GetType(Integer))
        _ret.Add("unitno", GetType(Nullable(Of Integer)))
        _ret.Add("Unit", GetType(Nullable(Of Integer)))
        _ret.Add("branchno", GetType(Nullable(Of Integer)))
        _ret.Add("Branch", GetType(Nullable(Of Integer)))
        _ret.Add("special_begin", GetType(Nullable(Of Date)))
        _ret.Add("special_end", GetType(Nullable(Of Date)))
        _ret.Add("special_exc", GetType(Decimal))
        _ret.Add("special_inc", GetType(Decimal))
        Return _ret
    End Function
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim v As Object = Nothing
        If dict.TryGetValue("brspecialno", v) Then
            If v Is DBNull.Value Then
                _brspecialno = 0
            Else
                _brspecialno = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("unitno", v) Then
            If v Is DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = CType(v, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", v) Then
            If v Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(v, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("special_begin", v) Then
            If v Is DBNull.Value Then
                _special_begin = Nothing
            Else
                _special_begin = CType(v, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("special_end", v) Then
            If v Is DBNull.Value Then
                _special_end = Nothing
            Else
                _special_end = CType(v, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("special_exc", v) Then
            If v Is DBNull.Value Then
                _special_exc = Nothing
            Else
                _special_exc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("special_inc", v) Then
            If v Is DBNull.Value Then
                _special_inc = Nothing
            Else
                _special_inc = CType(v, Decimal)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim _ret As New Dictionary(Of String, Object)(7)
        _ret.Add("brspecialno", _brspecialno)
        _ret.Add("unitno", _unitno)
        _ret.Add("branchno", _branchno)
        _ret.Add("special_begin", _special_begin)
        _ret.Add("special_end", _special_end)
        _ret.Add("special_exc", _special_exc)
        _ret.Add("special_inc", _special_inc)
        Return _ret
    End Function

    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx as Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("brspecialno", i) Then
            If reader.IsDBNull(i) Then
                _brspecialno = Nothing
            Else
                _brspecialno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("unitno", i) Then
            If reader.IsDBNull(i) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("special_begin", i) Then
            If reader.IsDBNull(i) Then
                _special_begin = Nothing
            Else
                _special_begin = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("special_end", i) Then
            If reader.IsDBNull(i) Then
                _special_end = Nothing
            Else
                _special_end = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("special_exc", i) Then
            If reader.IsDBNull(i) Then
                _special_exc = Nothing
            Else
                _special_exc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("special_inc", i) Then
            If reader.IsDBNull(i) Then
                _special_inc = Nothing
            Else
                _special_inc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
