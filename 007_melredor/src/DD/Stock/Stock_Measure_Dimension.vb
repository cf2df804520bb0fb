' Maps one row of the STOCK_MEASURE_DIMENSION table onto a DDbase entity that holds a decimal
' value, a name, a read-only flag and an optional link to a parent Stock_Measure. Each property
' setter first clamps or truncates the value to its column limits, then passes it through
' PropertyModify, and calls PropertyHasChanged only when the result differs from the stored field.
' The parent link is kept twice: as the key in _measureno and as a lazily loaded object in
' _Measure. Changing the key drops the object, and setMeasure sets both together. _FromSQLReader
' and _FromDictionary write the backing fields directly, so no change notification fires, and
' _ToDictionary returns the fields as a name-to-value map.
Imports System.Runtime.Serialization

Namespace DD.Stock
<Serializable()> _
<DataContract()> _
    Public Class Stock_Measure_Dimension
        Inherits DDbase

        Private _measuredimensionno As Integer
        Private _measureno As Integer?
        ''' <summary>
        ''' Cached parent object for _measureno. Nothing means either no parent key or not loaded
        ''' yet, which is why isloadedMeasure and the Measure getter test it before use.
        ''' </summary>
        Private _Measure As melredor.Stock.Stock_Measure = Nothing
        Private _dimension_value As Decimal
        Private _dimension_name As String
        Private _is_readonly As Boolean

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "STOCK_MEASURE_DIMENSION"
            End Get
        End Property

        ''' <summary>
        ''' The generic key accessor goes through the measuredimensionno property, so assigning it
        ''' runs PropertyModify and change notification. CInt requires a value convertible to
        ''' Integer.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return measuredimensionno
            End Get
            Set(value As Object)
                measuredimensionno = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "measuredimensionno"
            End Get
        End Property

        Public ReadOnly Property measuredimensionno_NiceID As String
            Get
                Return measuredimensionno.ToString()
            End Get
        End Property

        <DataMember()> _
        Public Overridable Property measuredimensionno As Integer
            Get
                Return _measuredimensionno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' PropertyModify may replace the incoming value, and the comparison below uses
                ' what it returns.
                value = PropertyModify("measuredimensionno", value)
                If _measuredimensionno <> value Then
                    changed = True
                End If
                If changed Then
                    _measuredimensionno = value
                    PropertyHasChanged("measuredimensionno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property measureno As Integer?
            Get
                Return _measureno
            End Get
            Set(value As Integer?)
                ' A key of 0 is stored as no parent, so setting 0 over a stored 5 clears the key
                ' and raises a change. When value is Nothing, the comparison yields Nothing, which
                ' If treats as False.
                If value = 0 Then
                    value = Nothing
                End If
                Dim changed As Boolean = False
                value = PropertyModify("measureno", value)
                If Not value.HasValue Then
                    If _measureno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_measureno) Then
                    changed = True
                End If
                If changed Then
                    ' The parent's existence is checked only with a context attached, a non-null
                    ' key, no load in progress and __checkForeignExists set. The exception is
                    ' thrown before any field changes, so the old key and cached object stay as
                    ' they were.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Measure)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_MEASURE #{0} Does Not Exist In Database [Stock_Measure_Dimension]", value))
                    End If
                    ' Drops the cached parent so the next Measure access loads the object for the
                    ' new key rather than returning the old one.
                    _Measure = Nothing
                    _measureno = value
                    PropertyHasChanged("measureno")
                End If
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore()> _
<IgnoreDataMember()> _
<System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Measure As melredor.Stock.Stock_Measure
            Get
                ' With no key the getter returns Nothing without touching the database. With a key
                ' but no cached object it loads uncached when __AutoLoad is set, and otherwise
                ' throws. Because loadMeasure returns quietly when there is no context under
                ' __AutoLoad, this can still return Nothing while a key is set.
                If Not _measureno.HasValue Then
                    Return Nothing
                End If
                If _Measure Is Nothing Then
                    If __AutoLoad Then
                        loadMeasure(False, False)
                    Else
                        Throw New Exception("Attempted to access Measure before calling loadMeasure [STOCK_MEASURE]")
                    End If
                End If
                Return _Measure
            End Get
        End Property

        Public ReadOnly Property measureno_NiceID As String
            Get
                If Not measureno.HasValue Then
                    Return Nothing
                End If
                Return measureno.ToString()
            End Get
        End Property

        Public Function isloadedMeasure() As Boolean
            If _Measure Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadMeasure()
            _Measure = Nothing
        End Sub

        ''' <summary>
        ''' Fills _Measure from the context. Without a context it returns silently under __AutoLoad
        ''' and throws otherwise. It fetches again when nothing is cached, when reload is True, or
        ''' when the cached object's key no longer matches _measureno. The cached flag chooses
        ''' LoadCached over Load.
        ''' </summary>
        Public Sub loadMeasure(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ctx As MelreDorContext = _ddx
            If ctx Is Nothing Then
                If __AutoLoad Then
                    Return
                End If
                Throw New Exception("_ddx DataContext not set - loadMeasure")
            End If
            If Not _measureno.HasValue Then
                _Measure = Nothing
            ElseIf _Measure Is Nothing OrElse reload OrElse _Measure.__primarykey <> _measureno Then
                If cached Then
                    _Measure = ctx.LoadCached(Of melredor.Stock.Stock_Measure)(_measureno)
                Else
                    _Measure = ctx.Load(Of melredor.Stock.Stock_Measure)(_measureno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the object and key together, skipping PropertyModify and the existence check that
        ''' the measureno setter performs. A change is reported only when the key is replaced, or
        ''' when clearing to Nothing where the object was unloaded or differed. For example, with
        ''' _measureno = 7, passing another object whose key is 7 swaps the object without
        ''' notification. Passing Nothing while nothing is loaded notifies even if the key was
        ''' already Nothing.
        ''' </summary>
        Public Sub setMeasure(ob As melredor.Stock.Stock_Measure)
            Dim changed As Boolean
            If isloadedMeasure() Then
                If Measure IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Measure = ob
            If ob Is Nothing Then
                _measureno = Nothing
            ElseIf _measureno.HasValue AndAlso _measureno = ob.__primarykey Then
                changed = False
            Else
                _measureno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
            If changed Then
                PropertyHasChanged("measureno")
            End If
        End Sub

        <DataMember()> _
        Public Overridable Property dimension_value As Decimal
            Get
                Return _dimension_value
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Outside a load, values are clamped to the limits for precision 8, scale 4.
                ' During a load (_ddx._loading) out-of-range values are kept as given.
                If value > Main.MaxValuePrecisionScale(8, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(8, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(8, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(8, 4)
                    End If
                End If
                value = PropertyModify("dimension_value", value)
                If _dimension_value <> value Then
                    changed = True
                End If
                If changed Then
                    _dimension_value = value
                    PropertyHasChanged("dimension_value")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property dimension_name As String
            Get
                Return _dimension_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Input longer than 255 characters is cut to 255 and always counts as a change.
                ' Re-setting the same long string therefore notifies again even though the stored
                ' value is identical.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("dimension_name", value)
                If value Is Nothing Then
                    If _dimension_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dimension_name) Then
                    changed = True
                End If
                If changed Then
                    _dimension_name = value
                    PropertyHasChanged("dimension_name")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property is_readonly As Boolean
            Get
                Return _is_readonly
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("is_readonly", value)
                If _is_readonly <> value Then
                    changed = True
                End If
                If changed Then
                    _is_readonly = value
                    PropertyHasChanged("is_readonly")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map that DDbase.SanitizeDictionary uses to shape incoming dictionaries.
        ''' "Measure" is listed with the key's type, Integer?, not the object type.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(5)
            fields("measuredimensionno") = GetType(Integer)
            fields("measureno") = GetType(Integer?)
            fields("Measure") = GetType(Integer?)
            fields("dimension_value") = GetType(Decimal)
            fields("dimension_name") = GetType(String)
            fields("is_readonly") = GetType(Boolean)
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Only keys present in dict are applied, and absent keys leave current values untouched.
        ''' DBNull becomes 0, Nothing or False. Values are written without clamping, truncation or
        ''' notification, and _Measure is not cleared when measureno changes here.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim fieldValue As Object = Nothing
            If dict.TryGetValue("measuredimensionno", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _measuredimensionno = 0
                Else
                    _measuredimensionno = CInt(fieldValue)
                End If
            End If
            If dict.TryGetValue("measureno", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _measureno = Nothing
                Else
                    ' CType unboxes to Integer?, so the value must be a boxed Integer or
                    ' convertible to one.
                    _measureno = CType(fieldValue, Integer?)
                End If
            End If
            If dict.TryGetValue("dimension_value", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal stores 0, so a database null cannot be told
                    ' apart from zero afterwards.
                    _dimension_value = Nothing
                Else
                    _dimension_value = CDec(fieldValue)
                End If
            End If
            If dict.TryGetValue("dimension_name", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _dimension_name = Nothing
                Else
                    _dimension_name = CStr(fieldValue)
                End If
            End If
            If dict.TryGetValue("is_readonly", fieldValue) Then
                If fieldValue Is DBNull.Value Then
                    _is_readonly = False
                Else
                    _is_readonly = CBool(fieldValue)
                End If
            End If
        End Sub

        ''' <summary>
        ''' A null key is stored as Nothing rather than DBNull. The loaded Measure object is not
        ''' included, only its key.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(5)
            dict("measuredimensionno") = _measuredimensionno
            dict("measureno") = _measureno
            dict("dimension_value") = _dimension_value
            dict("dimension_name") = _dimension_name
            dict("is_readonly") = _is_readonly
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and columns it lacks are skipped, leaving
        ''' those fields as they were. The typed getters require matching column types, for example
        ''' an int column for GetInt32.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("measuredimensionno", idx) Then
                If reader.IsDBNull(idx) Then
                    _measuredimensionno = 0
                Else
                    _measuredimensionno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("measureno", idx) Then
                If reader.IsDBNull(idx) Then
                    _measureno = Nothing
                Else
                    _measureno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("dimension_value", idx) Then
                If reader.IsDBNull(idx) Then
                    _dimension_value = Nothing
                Else
                    ' Only the upper bound is applied here, whereas the dimension_value setter
                    ' also raises values below the minimum.
                    _dimension_value = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(8, 4))
                End If
            End If
            If colidx.TryGetValue("dimension_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _dimension_name = Nothing
                Else
                    _dimension_name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("is_readonly", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_readonly = False
                Else
                    _is_readonly = reader.GetBoolean(idx)
                End If
            End If
        End Sub

    End Class
End Namespace
