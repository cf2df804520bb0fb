' Represents one row of INV_CASHUP_TILL_COUNT as an entity built on DDbase, with a count number
' key, an optional link to an Inv_Cashup_Till row, a type code of at most 10 characters and a
' decimal amount. Each property setter passes the new value through PropertyModify, compares the
' result with the stored field, and calls PropertyHasChanged only when the value really differs.
' The related till object is held lazily in _Cashuptill and is dropped whenever cashuptillno
' changes, so it never outlives the key it was loaded for. Rows come in through _FromSQLReader or
' _FromDictionary, which write the backing fields directly, and go out through _ToDictionary.
Imports System.Data

Namespace DD.Invoice
<Serializable, Runtime.Serialization.DataContract()> _
Public Class Inv_Cashup_Till_Count
    Inherits DDbase

#Region "Properties"

    <Runtime.Serialization.IgnoreDataMember()> _
    Overrides ReadOnly Property __table As String
        Get
            Return "INV_CASHUP_TILL_COUNT"
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes go through countno, so setting the key through the base class still runs
    ''' that setter and raises its change notification.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return countno
        End Get
        Set(value As Object)
            countno = value
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "countno"
        End Get
    End Property

    Public ReadOnly Property countno_NiceID As String
        Get
            Return countno.ToString()
        End Get
    End Property

    ''' <summary>The table's primary key.</summary>
    <Runtime.Serialization.DataMember()> Overridable Property countno As Integer
        Get
            Return _countno
        End Get
        Set(Value As Integer)
            Dim __changed As Boolean = False

            ' The value returned by PropertyModify, not the one passed in, is the one that gets
            ' compared and stored.
            Value = PropertyModify("countno", Value)

            If _countno <> Value Then __changed = True

            If __changed Then
                _countno = Value
                PropertyHasChanged("countno")
            End If
        End Set
    End Property
    Private _countno As Integer

    <Runtime.Serialization.DataMember()> Overridable Property cashuptillno As Integer?
        Get
            Return _cashuptillno
        End Get
        Set(Value As Integer?)
            ' Zero is folded into Nothing, so 0 and Nothing both mean no linked cash-up till. For
            ' example, setting 0 while 5 is stored clears the key and raises a change.
            If Not Value.HasValue OrElse Value = 0 Then Value = Nothing
            Dim __changed As Boolean = False

            Value = PropertyModify("cashuptillno", Value)

            If Not Value.HasValue Then
                If _cashuptillno.HasValue Then __changed = True
            Else
                If Not Value.Equals(_cashuptillno) Then
                    ' The existence check runs only when a context is attached, it is not in the
                    ' middle of a load, and __checkForeignExists is on. In every other case any
                    ' non-zero number is accepted without a database lookup.
                    If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso Not _ddx._loading Then If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Cashup_Till)(Value) Then _
                        Throw New DatabaseNotFoundException(String.Format("INV_CASHUP_TILL #{0} Does Not Exist In Database [Inv_Cashup_Till_Count]", Value))
                    __changed = True
                End If
            End If

            If __changed Then
                ' Dropping the cached till first keeps Cashuptill from handing back an object that
                ' belongs to the previous key.
                _Cashuptill = Nothing
                _cashuptillno = Value
                PropertyHasChanged("cashuptillno")
            End If
        End Set
    End Property
    Private _cashuptillno As Integer?

    ReadOnly Property cashuptillno_NiceID As String
        Get
            If cashuptillno Is Nothing Then Return Nothing
            Return cashuptillno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Loads on first access when __AutoLoad is set and throws otherwise. With auto-load on but no
    ''' context, loadCashuptill returns early, so this can still give Nothing even though a key is
    ''' set.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore(), Runtime.Serialization.IgnoreDataMember(), ComponentModel.Browsable(True)> _
    Overridable ReadOnly Property Cashuptill As melredor.Invoice.Inv_Cashup_Till
        Get
            If Not _cashuptillno.HasValue Then Return Nothing
            If _Cashuptill Is Nothing Then
                If __AutoLoad Then
                    loadCashuptill()
                Else
                    Throw New Exception("Attempted to access Cashuptill before calling loadCashuptill [INV_CASHUP_TILL]")
                End If
            End If
            Return _Cashuptill
        End Get
    End Property
    Private _Cashuptill As melredor.Invoice.Inv_Cashup_Till = Nothing

    Public Function isloadedCashuptill() As Boolean
        If _Cashuptill Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCashuptill()
        _Cashuptill = Nothing
    End Sub

    Public Sub loadCashuptill(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddx As MelreDorContext = _ddx
        If __ddx Is Nothing Then
            ' With auto-load on, a missing context is ignored quietly instead of raising.
            If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadCashuptill")
        End If

        If Not _cashuptillno.HasValue Then
            _Cashuptill = Nothing
            Exit Sub
        End If

        ' An already loaded till is kept when reload is False and its primary key still equals
        ' cashuptillno. Every other case goes to the context.
        If _Cashuptill IsNot Nothing Then If Not reload Then If _Cashuptill IsNot Nothing Then If _Cashuptill.__primarykey = _cashuptillno Then Exit Sub
        ' cached chooses LoadCached over Load, and both are keyed by the stored cashuptillno.
        If cached Then
            _Cashuptill = __ddx.LoadCached(Of melredor.Invoice.Inv_Cashup_Till)(_cashuptillno)
        Else
            _Cashuptill = __ddx.Load(Of melredor.Invoice.Inv_Cashup_Till)(_cashuptillno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the related object and its key together, skipping the zero folding, PropertyModify and
    ''' the existence check that the cashuptillno setter applies. A change is raised unless the key
    ''' stays the same: passing a different object with key 7 while cashuptillno is already 7 raises
    ''' nothing.
    ''' </summary>
    Public Sub setCashuptill(ob As melredor.Invoice.Inv_Cashup_Till)
        Dim __changed As Boolean

        If isloadedCashuptill() Then
            If Cashuptill IsNot ob Then __changed = True Else __changed = False
        Else
            __changed = True
        End If

        _Cashuptill = ob
        If ob Is Nothing Then
            _cashuptillno = Nothing
        ElseIf _cashuptillno IsNot Nothing AndAlso _cashuptillno = ob.__primarykey Then
            __changed = False
        Else
            _cashuptillno = Convert.ToInt32(ob.__primarykey)
            __changed = True
        End If

        If __changed Then PropertyHasChanged("cashuptillno")
    End Sub

    <Runtime.Serialization.DataMember()> Overridable Property type As String
        Get
            Return _type
        End Get
        Set(Value As String)
            Dim __changed As Boolean = False

            ' Strings longer than 10 characters are cut to their first 10, so "ABCDEFGHIJKL" is
            ' stored as "ABCDEFGHIJ". The flag set here is never cleared, so a truncated value
            ' raises a change even when it ends up equal to the stored one.
            If Value IsNot Nothing AndAlso Value.Length > 10 Then
                Value = Value.Substring(0, 10)
                __changed = True
            End If

            Value = PropertyModify("type", Value)

            If Value Is Nothing Then
                If _type IsNot Nothing Then __changed = True
            Else
                If Not Value.Equals(_type) Then
                    __changed = True
                End If
            End If

            If __changed Then
                _type = Value
                PropertyHasChanged("type")
            End If
        End Set
    End Property
    Private _type As String

    <Runtime.Serialization.DataMember()> Overridable Property amount As Decimal
        Get
            Return _amount
        End Get
        Set(Value As Decimal)
            Dim __changed As Boolean = False

            ' Outside a context load, values beyond the bounds for precision 12 and scale 2 are
            ' pulled back to those bounds before PropertyModify sees them. During a load the value
            ' passes through unchanged.
            If Value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(12, 2)
            If Value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(12, 2)

            Value = PropertyModify("amount", Value)

            If _amount <> Value Then __changed = True

            If __changed Then
                _amount = Value
                PropertyHasChanged("amount")
            End If
        End Set
    End Property
    Private _amount As Decimal

#End Region

#Region "Dictionary and Reader"

    ''' <summary>
    ''' Maps field names to their expected types and feeds DDbase.SanitizeDictionary, which
    ''' _FromDictionary uses when asked to sanitize.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim fields As New Dictionary(Of String, System.Type)(4)
        fields("countno") = GetType(Integer)
        fields("cashuptillno") = GetType(Integer?)
        fields("Cashuptill") = GetType(Integer?)
        fields("type") = GetType(String)
        fields("amount") = GetType(Decimal)
        Return fields
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no change notification, zero folding, truncation,
    ''' clamping or foreign-key check happens here. Keys absent from dict leave their fields as they
    ''' were, and DBNull resets a field to its default.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim val As Object = Nothing
        If dict.TryGetValue("countno", val) Then
            If val Is DBNull.Value Then
                _countno = 0
            Else
                _countno = CInt(val)
            End If
        End If
        If dict.TryGetValue("cashuptillno", val) Then
            If val Is DBNull.Value Then
                _cashuptillno = Nothing
            Else
                ' Unlike the setter, a 0 arriving here is stored as 0 rather than Nothing.
                _cashuptillno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("type", val) Then
            If val Is DBNull.Value Then
                _type = Nothing
            Else
                _type = CStr(val)
            End If
        End If
        If dict.TryGetValue("amount", val) Then
            If val Is DBNull.Value Then
                _amount = Nothing
            Else
                _amount = CDec(val)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the raw backing fields under their column names. cashuptillno may be Nothing, and
    ''' the loaded till object is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict("countno") = _countno
        dict("cashuptillno") = _cashuptillno
        dict("type") = _type
        dict("amount") = _amount
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read and the rest keep their current values. Like _FromDictionary, this bypasses the
    ''' setters.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("countno", idx) Then
            If reader.IsDBNull(idx) Then
                _countno = 0
            Else
                _countno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("cashuptillno", idx) Then
            If reader.IsDBNull(idx) Then
                _cashuptillno = Nothing
            Else
                _cashuptillno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("type", idx) Then
            If reader.IsDBNull(idx) Then
                _type = Nothing
            Else
                _type = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("amount", idx) Then
            If reader.IsDBNull(idx) Then
                _amount = Nothing
            Else
                ' A stored amount above the precision 12, scale 2 maximum is capped to that
                ' maximum as it is read.
                _amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
