' Represents one row of the ST_BOM_PRODUCTION_RUN_SERIAL table: an integer key, an optional
' production run number and a serial number string, built on the DDbase plumbing. Property setters
' pass each value through PropertyModify, compare the result with the stored field and call
' PropertyHasChanged only on a real change. The production run reference is held twice: the number
' in _prodrunno and a lazily loaded object in _Prodrun. Changing the number clears the object, so
' the next access reloads it through the _ddx context. The dictionary and data reader methods copy
' column values straight into the backing fields.
Imports melredor.Components
Imports melredor.Components.Property

Namespace DD.Stock
<Serializable, Runtime.Serialization.DataContract> Public Class St_Bom_Production_Run_Serial
    Inherits DDbase

    Private _prodrunserno As Integer

    Private _prodrunno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached related object for _prodrunno; Nothing means not loaded yet, not necessarily that no
    ''' run is referenced.
    ''' </summary>
    Private _Prodrun As melredor.Stock.St_Bom_Production_Run = Nothing

    Private _serial_number As String

    ''' <summary>
    ''' Returns "ST_BOM_PRODUCTION_RUN_SERIAL"
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __table As String
        Get
            __table = "ST_BOM_PRODUCTION_RUN_SERIAL"
        End Get
    End Property

    ''' <summary>
    ''' Exposes prodrunserno as an Object so base class code can read and write the key without
    ''' knowing its type.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            __primarykey = prodrunserno
        End Get
        Set(value As Object)
            prodrunserno = value
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            __pkcolname = "prodrunserno"
        End Get
    End Property

    Public ReadOnly Property prodrunserno_NiceID As String
        Get
            prodrunserno_NiceID = prodrunserno.ToString
        End Get
    End Property

    <Runtime.Serialization.DataMember> Public Overridable Property prodrunserno As Integer
        Get
            Return _prodrunserno
        End Get
        Set(v As Integer)
            Dim setto As Integer
            ' The value returned by PropertyModify replaces the incoming one, and the equality
            ' check below uses that returned value.
            setto = PropertyModify("prodrunserno", v)

            v = setto

            If _prodrunserno = v Then
                Exit Property
            End If

            _prodrunserno = v
            PropertyHasChanged("prodrunserno")
        End Set
    End Property

    <Runtime.Serialization.DataMember> Public Overridable Property prodrunno As Nullable(Of Integer)
        Get
            Return _prodrunno
        End Get
        Set(v As Nullable(Of Integer))
            Dim _emitChange As Boolean = False
            Dim empty As Nullable(Of Integer)
            Dim setto As Nullable(Of Integer)
            ' Zero is treated as no reference, so assigning 0 stores Nothing. A Nothing input
            ' makes the comparison yield Nothing, which the If treats as false.
            If CType(v, Nullable(Of Integer)) = 0 Then v = empty
            setto = PropertyModify("prodrunno", v)

            v = setto

            If Not v.HasValue Then
                If _prodrunno.HasValue Then _emitChange = True
            Else
                If Not v.Equals(_prodrunno) Then _emitChange = True
            End If

            If _emitChange = False Then
                Exit Property
            End If

            ' The existence lookup runs only when a context is attached, a value is present, the
            ' context is not loading and __checkForeignExists is set. Otherwise any number is
            ' accepted unchecked.
            If Not _ddx Is Nothing _
                AndAlso v.HasValue _
                AndAlso (Not _ddx._loading And __checkForeignExists) _
                AndAlso Not _ddx.Exists(Of melredor.Stock.St_Bom_Production_Run)(v) _
            Then
                Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN #{0} Does Not Exist In Database [St_Bom_Production_Run_Serial]", v))
            End If
            ' Dropping the cached object forces Prodrun to reload it for the new number instead of
            ' returning the previous run.
            _Prodrun = Nothing
            _prodrunno = v
            PropertyHasChanged("prodrunno")
        End Set
    End Property

    <ComponentModel.Browsable(True), Runtime.Serialization.IgnoreDataMember, Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Prodrun As melredor.Stock.St_Bom_Production_Run
        Get
            ' With a number present but nothing cached, this either loads on demand or throws,
            ' depending on __AutoLoad. If AutoLoad is on but no context is attached, loadProdrun
            ' exits quietly and Nothing is returned.
            If Not _prodrunno.HasValue Then Return Nothing
            If _Prodrun Is Nothing Then
                If __AutoLoad Then
                    loadProdrun()
                Else
                    Throw New Exception("Attempted to access Prodrun before calling loadProdrun [ST_BOM_PRODUCTION_RUN]")
                End If
            End If
            Return _Prodrun
        End Get
    End Property

    Public ReadOnly Property prodrunno_NiceID As String
        Get
            If Not prodrunno.HasValue Then Return Nothing
            Dim idv As Nullable(Of Integer)
            idv = prodrunno
            prodrunno_NiceID = idv.ToString
        End Get
    End Property

    ''' <summary>
    ''' Is the related Prodrun loaded? 
    ''' </summary>
    Public Function isloadedProdrun() As Boolean
        If _Prodrun Is Nothing Then
            isloadedProdrun = False
        Else
            isloadedProdrun = True
        End If
    End Function

    ''' <summary>
    ''' Unloads Prodrun
    ''' </summary>
    Public Sub unloadProdrun()
        _Prodrun = Nothing
    End Sub

    ''' <summary>
    ''' Loads Prodrun
    ''' </summary>
    Public Sub loadProdrun(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Without a context, the method throws only when AutoLoad is off; with AutoLoad on it
        ' leaves _Prodrun untouched.
        If _ddx Is Nothing Then
            If Not __AutoLoad Then
                Throw New Exception("_ddx DataContext not set - loadProdrun")
            Else
                Exit Sub
            End If
        End If

        If Not _prodrunno.HasValue Then
            _Prodrun = Nothing
            Exit Sub
        End If

        ' Reloads when nothing is cached, when asked to, or when the cached object's key no longer
        ' matches the stored number.
        If _Prodrun Is Nothing OrElse reload = True OrElse _Prodrun.__primarykey <> _prodrunno Then
            If cached Then
                _Prodrun = _ddx.LoadCached(Of melredor.Stock.St_Bom_Production_Run)(_prodrunno)
            Else
                _Prodrun = _ddx.Load(Of melredor.Stock.St_Bom_Production_Run)(_prodrunno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the related object and its key together, bypassing PropertyModify and the existence
    ''' check used by the prodrunno setter. A change is signalled under prodrunno, the backing
    ''' column.
    ''' </summary>
    Public Sub setProdrun(ByVal ob As melredor.Stock.St_Bom_Production_Run)
        Dim _emitChange As Boolean
        If isloadedProdrun() Then
            If Me.Prodrun IsNot ob Then _emitChange = True Else _emitChange = False
        Else
            _emitChange = True
        End If
        _Prodrun = ob

        If ob Is Nothing Then
            _prodrunno = Nothing
        Else
            ' If the new object's key equals the stored number, no change is signalled even when a
            ' different object instance was passed.
            If _prodrunno IsNot Nothing _
            AndAlso _prodrunno = ob.__primarykey Then
                _emitChange = False
            Else
                _prodrunno = ob.__primarykey
                _emitChange = True
            End If
        End If

        If _emitChange = True Then
            PropertyHasChanged("prodrunno")
        End If
    End Sub

    ''' <summary>[Maps to SERIAL_NUMBER VARCHAR(255)]</summary>
    <Runtime.Serialization.DataMember> Public Overridable Property serial_number As String
        Get
            Return _serial_number
        End Get
        Set(v As String)
            Dim _emitChange As Boolean = False
            Dim setto As String
            ' Text longer than the 255-character column is cut to its first 255 characters. For
            ' example, a 300-character input keeps 255, and the flag set here forces a change
            ' notification even if that result equals the current value.
            If v IsNot Nothing AndAlso v.Length > 255 Then
                v = v.Substring(0, 255)
                _emitChange = True
            End If

            setto = PropertyModify("serial_number", v)

            v = setto


            If v Is Nothing Then
                If _serial_number IsNot Nothing Then _emitChange = True
            Else
                If Not v.Equals(_serial_number) Then _emitChange = True
            End If

            If _emitChange = False Then
                Exit Property
            End If

            _serial_number = v
            PropertyHasChanged("serial_number")
        End Set
    End Property

    ''' <summary>
    ''' Column name to type map that SanitizeDictionary uses to filter and convert incoming
    ''' dictionaries; it also has a Prodrun entry typed like the key column.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim __Fields = New Dictionary(Of String, System.Type)(3)
        __Fields("prodrunserno") = GetType(Integer)
        __Fields("prodrunno") = GetType(Nullable(Of Integer))
        __Fields("Prodrun") = GetType(Nullable(Of Integer))
        __Fields("serial_number") = GetType(String)
        Return __Fields
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, so no PropertyModify, truncation, existence check or change
    ''' notification happens here, and _Prodrun is not cleared. Keys missing from dict leave their
    ''' fields unchanged; DBNull sets them to Nothing, which makes prodrunserno 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim val As Object = Nothing
        If dict.TryGetValue("prodrunserno", val) Then
            If val Is DBNull.Value Then
                _prodrunserno = Nothing
            Else
                _prodrunserno = val
            End If
        End If

        If dict.TryGetValue("prodrunno", val) Then
            If val Is DBNull.Value Then
                _prodrunno = Nothing
            Else
                _prodrunno = val
            End If
        End If

        If dict.TryGetValue("serial_number", val) Then
            If val Is DBNull.Value Then
                _serial_number = Nothing
            Else
                _serial_number = val
            End If
        End If

    End Sub

    ''' <summary>
    ''' Emits only column values; the loaded Prodrun object is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(3)
        dict("prodrunserno") = _prodrunserno
        dict("prodrunno") = _prodrunno
        dict("serial_number") = _serial_number
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read and the others keep their current values. Like _FromDictionary, it sets fields without
    ''' change notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = Nothing
        If colidx.TryGetValue("prodrunserno", idx) Then
            If reader.IsDBNull(idx) Then
                _prodrunserno = Nothing
            Else
                _prodrunserno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("prodrunno", idx) Then
            If reader.IsDBNull(idx) Then
                _prodrunno = Nothing
            Else
                _prodrunno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("serial_number", idx) Then
            If reader.IsDBNull(idx) Then
                _serial_number = Nothing
            Else
                _serial_number = reader.GetString(idx)
            End If
        End If

    End Sub
End Class
End Namespace
