' Maps one row of STOCK_MEASURE_CONVERSION: its own key, a conversion factor, and two optional
' references to Stock_Measure rows held as nullable keys. Each reference pairs its key with a
' lazily loaded object. The key setter checks through the context that the target exists, drops
' the cached object and raises a change. The load, set and unload methods manage the object
' itself. With __AutoLoad on, reading Measure or Conversion_Measure loads the object on first use;
' with it off, reading before loading throws. Dictionary and reader methods fill fields directly,
' without checks or change notices.
Imports melredor.Utility
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Runtime.Serialization
Namespace DD.Stock
<Serializable()>
<DataContract()>
Public Class Stock_Measure_Conversion
    Inherits DDbase
#Region "System"
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STOCK_MEASURE_CONVERSION"
        End Get
    End Property
    ''' <summary>
    ''' The generic primary key is measureconversionno boxed as Object. Assigning it goes through
    ''' the measureconversionno setter, so change tracking still applies.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return measureconversionno
        End Get
        Set(ByVal value As Object)
            measureconversionno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "measureconversionno"
        End Get
    End Property
#End Region

#Region "Public"
    Public ReadOnly Property measureconversionno_NiceID As String
        Get
            Return measureconversionno.ToString
        End Get
    End Property
#End Region

#Region "Properties"
    Private _measureconversionno As Integer
    <DataMember()>
    Public Overridable Property measureconversionno() As Integer
        Get
            Return _measureconversionno
        End Get
        Set(ByVal value As Integer)
            Dim save As Boolean = False
            value = PropertyModify("measureconversionno", value)
            If _measureconversionno <> value Then save = True
            If save Then
                _measureconversionno = value
                PropertyHasChanged("measureconversionno")
            End If
        End Set
    End Property
    Private _measureno As System.Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property measureno() As System.Nullable(Of Integer)
        Get
            Return _measureno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Zero means no reference. Assigning 0 stores Nothing, so a row whose measureno was 5
            ' is cleared and raises a change.
            If value = 0 Then value = Nothing
            Dim save As Boolean = False
            value = PropertyModify("measureno", value)
            ' A Nothing on one side counts as a change only when the other side is not Nothing.
            ' Otherwise Equals on the nullable values decides.
            If value Is Nothing Then
                If _measureno IsNot Nothing Then save = True
            Else
                If Not value.Equals(_measureno) Then save = True
            End If
            If save Then
                ' The existence check runs only when a context is attached, the new key is not
                ' Nothing, the context is not loading and __checkForeignExists is set. In every
                ' other case any key is accepted.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Measure)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_MEASURE #{0} Does Not Exist In Database [Stock_Measure_Conversion]", value))
                ' Dropping the cached object makes the next read of Measure load the row for the
                ' new key instead of returning the old one.
                _Measure = Nothing
                _measureno = value
                PropertyHasChanged("measureno")
            End If
        End Set
    End Property
    Private _Measure As melredor.Stock.Stock_Measure = Nothing
    <IgnoreDataMember()>
    <Browsable(True)>
    <JsonIgnore>
    Public Overridable ReadOnly Property Measure As melredor.Stock.Stock_Measure
        Get
            ' With no key, the getter returns Nothing without attempting a load or throwing.
            If Not _measureno.HasValue Then Return Nothing
            If _Measure Is Nothing Then
                If __AutoLoad Then
                    loadMeasure()
                Else
                    Throw New Exception("Attempted to access Measure before calling loadMeasure [STOCK_MEASURE]")
                End If
            End If
            Return _Measure
        End Get
    End Property
    Public ReadOnly Property measureno_NiceID As String
        Get
            If Not measureno.HasValue Then Return Nothing
            Return measureno.Value.ToString
        End Get
    End Property
    Public Function isloadedMeasure() As Boolean
        If Me._Measure Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadMeasure()
        Me._Measure = Nothing
    End Sub
    Public Sub loadMeasure(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Without a context, the call simply returns under __AutoLoad, so Measure then yields
        ' Nothing; without __AutoLoad it throws.
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadMeasure")
        End If
        If Not _measureno.HasValue Then
            Me._Measure = Nothing
            Exit Sub
        End If
        ' An already loaded object is kept unless reload is requested or its primary key no longer
        ' matches _measureno. A mismatch falls through the empty Then branch into the load below.
        If Me._Measure IsNot Nothing AndAlso Not reload Then
            If Me._Measure IsNot Nothing AndAlso DirectCast(Me._Measure, Stock_Measure).__primarykey <> _measureno Then
            Else
                Exit Sub
            End If
        End If
        ' The cached flag chooses the context's LoadCached instead of Load. Either result,
        ' including Nothing, replaces _Measure.
        If cached Then
            Me._Measure = ddx.LoadCached(Of melredor.Stock.Stock_Measure)(CObj(_measureno))
        Else
            Me._Measure = ddx.Load(Of melredor.Stock.Stock_Measure)(CObj(_measureno))
        End If
    End Sub
    ''' <summary>
    ''' Sets the object and the key together, without the existence check the measureno setter
    ''' performs.
    ''' </summary>
    Public Sub setMeasure(ByVal ob As melredor.Stock.Stock_Measure)
        Dim changed As Boolean
        If isloadedMeasure() Then
            ' Compares by reference, so a different instance of the same row still counts as a
            ' change at this point.
            If Me.Measure IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        Me._Measure = ob
        ' Passing Nothing clears the key and keeps changed as computed above, so clearing a
        ' reference that was never loaded still raises a change.
        If ob Is Nothing Then
            _measureno = Nothing
        ElseIf _measureno IsNot Nothing AndAlso _measureno = DirectCast(ob, Stock_Measure).__primarykey Then
            changed = False
        Else
            _measureno = Convert.ToInt32(DirectCast(ob, Stock_Measure).__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("measureno")
        End If
    End Sub
    Private _conversion_factor As Decimal
    <DataMember()>
    Public Overridable Property conversion_factor() As Decimal
        Get
            Return _conversion_factor
        End Get
        Set(ByVal value As Decimal)
            Dim save As Boolean = False
            ' Clamping to the limits from MaxValuePrecisionScale(8, 4) and
            ' MinValuePrecisionScale(8, 4) applies only to normal assignments. While the context
            ' is loading, out-of-range values are kept as given.
            If value > MaxValuePrecisionScale(8, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(8, 4)
            If value < MinValuePrecisionScale(8, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(8, 4)
            value = PropertyModify("conversion_factor", value)
            If _conversion_factor <> value Then save = True
            If save Then
                _conversion_factor = value
                PropertyHasChanged("conversion_factor")
            End If
        End Set
    End Property
    Private _conversion_measureno As System.Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property conversion_measureno() As System.Nullable(Of Integer)
        Get
            Return _conversion_measureno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Same rule as measureno: 0 is stored as Nothing, and the existence check, cache drop
            ' and change notice follow the same pattern.
            If value = 0 Then value = Nothing
            Dim save As Boolean = False
            value = PropertyModify("conversion_measureno", value)
            If value Is Nothing Then
                If _conversion_measureno IsNot Nothing Then save = True
            Else
                If Not value.Equals(_conversion_measureno) Then save = True
            End If
            If save Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Measure)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_MEASURE #{0} Does Not Exist In Database [Stock_Measure_Conversion]", value))
                _Conversion_Measure = Nothing
                _conversion_measureno = value
                PropertyHasChanged("conversion_measureno")
            End If
        End Set
    End Property
    Private _Conversion_Measure As melredor.Stock.Stock_Measure = Nothing
    <Browsable(True)>
    <IgnoreDataMember()>
    <JsonIgnore>
    Public Overridable ReadOnly Property Conversion_Measure As melredor.Stock.Stock_Measure
        Get
            If Not _conversion_measureno.HasValue Then Return Nothing
            If _Conversion_Measure Is Nothing Then
                If __AutoLoad Then
                    loadConversion_Measure()
                Else
                    Throw New Exception("Attempted to access Conversion_Measure before calling loadConversion_Measure [STOCK_MEASURE]")
                End If
            End If
            Return _Conversion_Measure
        End Get
    End Property
    Public ReadOnly Property conversion_measureno_NiceID As String
        Get
            If Not conversion_measureno.HasValue Then Return Nothing
            Return conversion_measureno.Value.ToString
        End Get
    End Property
    Public Function isloadedConversion_Measure() As Boolean
        If Me._Conversion_Measure Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadConversion_Measure()
        Me._Conversion_Measure = Nothing
    End Sub
    ''' <summary>
    ''' Mirrors loadMeasure for the second reference, using _conversion_measureno and
    ''' _Conversion_Measure with the same context, reload and cached rules.
    ''' </summary>
    Public Sub loadConversion_Measure(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadConversion_Measure")
        End If
        If Not _conversion_measureno.HasValue Then
            Me._Conversion_Measure = Nothing
            Exit Sub
        End If
        If Me._Conversion_Measure IsNot Nothing AndAlso Not reload Then
            If Me._Conversion_Measure IsNot Nothing AndAlso DirectCast(Me._Conversion_Measure, Stock_Measure).__primarykey <> _conversion_measureno Then
            Else
                Exit Sub
            End If
        End If
        If cached Then
            Me._Conversion_Measure = ddx.LoadCached(Of melredor.Stock.Stock_Measure)(CObj(_conversion_measureno))
        Else
            Me._Conversion_Measure = ddx.Load(Of melredor.Stock.Stock_Measure)(CObj(_conversion_measureno))
        End If
    End Sub
    ''' <summary>
    ''' Mirrors setMeasure: the reference comparison, the clear-on-Nothing behaviour and the
    ''' equal-key shortcut all apply to the conversion reference.
    ''' </summary>
    Public Sub setConversion_Measure(ByVal ob As melredor.Stock.Stock_Measure)
        Dim changed As Boolean
        If isloadedConversion_Measure() Then
            If Me.Conversion_Measure IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        Me._Conversion_Measure = ob
        If ob Is Nothing Then
            _conversion_measureno = Nothing
        ElseIf _conversion_measureno IsNot Nothing AndAlso _conversion_measureno = DirectCast(ob, Stock_Measure).__primarykey Then
            changed = False
        Else
            _conversion_measureno = Convert.ToInt32(DirectCast(ob, Stock_Measure).__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("conversion_measureno")
        End If
    End Sub
#End Region

#Region "Data Dictionary"
    ''' <summary>
    ''' Both the property names and the capitalized object names map to nullable Integer. The
    ''' conversion reference appears as conversion_measure, the key the dictionary and reader
    ''' methods use.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim result As New Dictionary(Of String, Type)(4)
        result("measureconversionno") = GetType(Integer)
        result("measureno") = GetType(System.Nullable(Of Integer))
        result("Measure") = GetType(System.Nullable(Of Integer))
        result("conversion_factor") = GetType(Decimal)
        result("conversion_measure") = GetType(System.Nullable(Of Integer))
        result("Conversion_Measure") = GetType(System.Nullable(Of Integer))
        Return result
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing
        ' DBNull becomes Nothing, which for the non-nullable key and factor means 0. Values are
        ' converted late-bound, so a value of an unconvertible type fails at this assignment.
        If dict.TryGetValue("measureconversionno", value) Then If value Is DBNull.Value Then _measureconversionno = Nothing Else _measureconversionno = value
        If dict.TryGetValue("measureno", value) Then If value Is DBNull.Value Then _measureno = Nothing Else _measureno = value
        If dict.TryGetValue("conversion_factor", value) Then If value Is DBNull.Value Then _conversion_factor = Nothing Else _conversion_factor = value
        ' The conversion reference travels under the key conversion_measure, while the property is
        ' named conversion_measureno.
        If dict.TryGetValue("conversion_measure", value) Then If value Is DBNull.Value Then _conversion_measureno = Nothing Else _conversion_measureno = value
    End Sub
    ''' <summary>
    ''' Uses the same four keys that _FromDictionary reads, so a round trip restores every field.
    ''' Loaded Stock_Measure objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(4)
        dict("measureconversionno") = _measureconversionno
        dict("measureno") = _measureno
        dict("conversion_factor") = _conversion_factor
        dict("conversion_measure") = _conversion_measureno
        Return dict
    End Function
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim x As Integer = 0
        If colidx.TryGetValue("measureconversionno", x) Then If reader.IsDBNull(x) Then _measureconversionno = Nothing Else _measureconversionno = reader.GetInt32(x)
        If colidx.TryGetValue("measureno", x) Then If reader.IsDBNull(x) Then _measureno = Nothing Else _measureno = reader.GetInt32(x)
        ' Reader values are capped at the same maximum the setter uses, then written straight to
        ' the field with no change notice.
        If colidx.TryGetValue("conversion_factor", x) Then If reader.IsDBNull(x) Then _conversion_factor = Nothing Else _conversion_factor = Math.Min(reader.GetDecimal(x), MaxValuePrecisionScale(8, 4))
        If colidx.TryGetValue("conversion_measure", x) Then If reader.IsDBNull(x) Then _conversion_measureno = Nothing Else _conversion_measureno = reader.GetInt32(x)
    End Sub
#End Region

End Class
End Namespace
