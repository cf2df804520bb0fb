' Represents one row of INV_CASHUP_TILL_LINK, which ties a cash-up till (cashuptillno) to a till
' (tillno) under its own linkno key. Both links follow the same pattern. Each has a nullable key
' whose setter folds 0 into Nothing, optionally checks that the target row exists, and clears the
' matching cached object. Each also has a lazily loaded object property with load, unload,
' is-loaded and set methods. The cached objects _Cashuptill and _Till are valid only for the key
' they were loaded under, and data enters through _FromSQLReader or _FromDictionary straight into
' the backing fields and leaves through _ToDictionary as the three key columns.
Imports System.Data

Namespace DD.Invoice
<Serializable, Runtime.Serialization.DataContract()> _
Public Class Inv_Cashup_Till_Link
    Inherits DDbase

#Region "Properties"

    <Runtime.Serialization.IgnoreDataMember()> _
    Overrides ReadOnly Property __table As String
        Get
            Return "INV_CASHUP_TILL_LINK"
        End Get
    End Property
    ''' <summary>
    ''' Goes through linkno in both directions, so a key assigned through the base class still
    ''' reaches that setter and its change notification.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return linkno
        End Get
        Set(value As Object)
            linkno = value
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "linkno"
        End Get
    End Property

    Public ReadOnly Property linkno_NiceID As String
        Get
            Return linkno.ToString()
        End Get
    End Property

    ''' <summary>The table's primary key.</summary>
    <Runtime.Serialization.DataMember()> Overridable Property linkno As Integer
        Get
            Return _linkno
        End Get
        Set(Value As Integer)
            Dim __changed As Boolean = False

            ' Comparison happens after PropertyModify, so whatever it returns decides whether a
            ' change is recorded.
            Value = PropertyModify("linkno", Value)

            If _linkno <> Value Then __changed = True

            If __changed Then
                _linkno = Value
                PropertyHasChanged("linkno")
            End If
        End Set
    End Property
    Private _linkno As Integer

    <Runtime.Serialization.DataMember()> Overridable Property cashuptillno As Integer?
        Get
            Return _cashuptillno
        End Get
        Set(Value As Integer?)
            ' 0 and Nothing are treated alike, so a link can be cleared by assigning either one.
            ' Assigning 0 when nothing is stored raises no change.
            If Not Value.HasValue OrElse Value = 0 Then Value = Nothing
            Dim __changed As Boolean = False

            Value = PropertyModify("cashuptillno", Value)

            If Not Value.HasValue Then
                If _cashuptillno.HasValue Then __changed = True
            Else
                If Not Value.Equals(_cashuptillno) Then
                    ' The Inv_Cashup_Till lookup is made only with a context present, outside its
                    ' loading phase, and with __checkForeignExists set. When the lookup finds
                    ' nothing, the exception is thrown before any field is touched.
                    If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso Not _ddx._loading Then If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Cashup_Till)(Value) Then _
                        Throw New DatabaseNotFoundException(String.Format("INV_CASHUP_TILL #{0} Does Not Exist In Database [Inv_Cashup_Till_Link]", Value))
                    __changed = True
                End If
            End If

            If __changed Then
                ' The cached till is cleared before the key is replaced, so the next Cashuptill
                ' access reloads it for the new number.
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
    ''' Returns Nothing when no key is stored. Otherwise it lazily calls loadCashuptill under
    ''' __AutoLoad, or throws so that callers must load explicitly.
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
            ' Without a context, auto-load mode returns and leaves the object unloaded, while
            ' explicit mode raises.
            If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadCashuptill")
        End If

        If Not _cashuptillno.HasValue Then
            _Cashuptill = Nothing
            Exit Sub
        End If

        ' Reuse happens only when the loaded object's key still matches cashuptillno and reload is
        ' False. A key changed through setCashuptill or the setter therefore forces a fresh load.
        If _Cashuptill IsNot Nothing Then If Not reload Then If _Cashuptill IsNot Nothing Then If _Cashuptill.__primarykey = _cashuptillno Then Exit Sub
        If cached Then
            _Cashuptill = __ddx.LoadCached(Of melredor.Invoice.Inv_Cashup_Till)(_cashuptillno)
        Else
            _Cashuptill = __ddx.Load(Of melredor.Invoice.Inv_Cashup_Till)(_cashuptillno)
        End If
    End Sub

    ''' <summary>
    ''' Assigning an object also writes its primary key into cashuptillno without any existence
    ''' check. Nothing clears both sides, and a change is raised only when the stored key actually
    ''' moves, so replacing one object with another of the same key stays silent.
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

    <Runtime.Serialization.DataMember()> Overridable Property tillno As Integer?
        Get
            Return _tillno
        End Get
        Set(Value As Integer?)
            ' The till key gets the same zero folding as cashuptillno, so 0 also means no till
            ' here.
            If Not Value.HasValue OrElse Value = 0 Then Value = Nothing
            Dim __changed As Boolean = False

            Value = PropertyModify("tillno", Value)

            If Not Value.HasValue Then
                If _tillno.HasValue Then __changed = True
            Else
                If Not Value.Equals(_tillno) Then
                    ' Checks against Inv_Tillno under the same conditions as the cash-up till
                    ' check, and the error names that table.
                    If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso Not _ddx._loading Then If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Tillno)(Value) Then _
                        Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Cashup_Till_Link]", Value))
                    __changed = True
                End If
            End If

            If __changed Then
                ' Clears _Till so it cannot stay paired with the old tillno.
                _Till = Nothing
                _tillno = Value
                PropertyHasChanged("tillno")
            End If
        End Set
    End Property
    Private _tillno As Integer?

    ReadOnly Property tillno_NiceID As String
        Get
            If tillno Is Nothing Then Return Nothing
            Return tillno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Behaves like Cashuptill but for the Inv_Tillno row, loading through loadTill when __AutoLoad
    ''' is on.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember(), Newtonsoft.Json.JsonIgnore(), ComponentModel.Browsable(True)> _
    Overridable ReadOnly Property Till As melredor.Invoice.Inv_Tillno
        Get
            If Not _tillno.HasValue Then Return Nothing
            If _Till Is Nothing Then
                If __AutoLoad Then
                    loadTill()
                Else
                    Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
                End If
            End If
            Return _Till
        End Get
    End Property
    Private _Till As melredor.Invoice.Inv_Tillno = Nothing

    Public Function isloadedTill() As Boolean
        If _Till Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadTill()
        _Till = Nothing
    End Sub

    Public Sub loadTill(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddx As MelreDorContext = _ddx
        If __ddx Is Nothing Then
            ' Same rule as loadCashuptill: auto-load mode tolerates a missing context, and
            ' explicit mode throws.
            If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadTill")
        End If

        If Not _tillno.HasValue Then
            _Till = Nothing
            Exit Sub
        End If

        ' Skips the database only when a till is loaded, reload is False and the loaded key equals
        ' tillno.
        If _Till IsNot Nothing Then If Not reload Then If _Till IsNot Nothing Then If _Till.__primarykey = _tillno Then Exit Sub
        If cached Then
            _Till = __ddx.LoadCached(Of melredor.Invoice.Inv_Tillno)(_tillno)
        Else
            _Till = __ddx.Load(Of melredor.Invoice.Inv_Tillno)(_tillno)
        End If
    End Sub

    ''' <summary>
    ''' Writes the object and tillno together, skipping PropertyModify and the existence check. For
    ''' example, passing an Inv_Tillno whose key is 3 while tillno is 8 stores 3 and raises a change
    ''' on tillno.
    ''' </summary>
    Public Sub setTill(ob As melredor.Invoice.Inv_Tillno)
        Dim __changed As Boolean

        If isloadedTill() Then
            If Till IsNot ob Then __changed = True Else __changed = False
        Else
            __changed = True
        End If

        _Till = ob
        If ob Is Nothing Then
            _tillno = Nothing
        ElseIf _tillno IsNot Nothing AndAlso _tillno = ob.__primarykey Then
            __changed = False
        Else
            _tillno = Convert.ToInt32(ob.__primarykey)
            __changed = True
        End If

        If __changed Then PropertyHasChanged("tillno")
    End Sub

#End Region

#Region "Dictionary and Reader"

    ''' <summary>
    ''' Type map passed to DDbase.SanitizeDictionary for sanitized dictionary input.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim fields As New Dictionary(Of String, System.Type)(3)
        fields("linkno") = GetType(Integer)
        fields("cashuptillno") = GetType(Integer?)
        fields("Cashuptill") = GetType(Integer?)
        fields("tillno") = GetType(Integer?)
        fields("Till") = GetType(Integer?)
        Return fields
    End Function

    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Fields are assigned directly, so loading from a dictionary raises no change events and runs
    ''' no foreign-key checks. Keys that are missing leave the current values alone, and DBNull
    ''' clears a field.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim val As Object = Nothing
        If dict.TryGetValue("linkno", val) Then
            If val Is DBNull.Value Then
                _linkno = 0
            Else
                _linkno = CInt(val)
            End If
        End If
        If dict.TryGetValue("cashuptillno", val) Then
            If val Is DBNull.Value Then
                _cashuptillno = Nothing
            Else
                ' A 0 in the dictionary is kept as 0 here rather than being folded into Nothing as
                ' the setter would.
                _cashuptillno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("tillno", val) Then
            If val Is DBNull.Value Then
                _tillno = Nothing
            Else
                _tillno = CType(val, Integer?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the three key columns are written out; the loaded Cashuptill and Till objects are left
    ''' out.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        dict("linkno") = _linkno
        dict("cashuptillno") = _cashuptillno
        dict("tillno") = _tillno
        Return dict
    End Function

    ''' <summary>
    ''' Reads only the columns listed in colidx, by ordinal, writing the backing fields without
    ''' notifications. A NULL column clears the nullable keys and sets linkno to 0.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("linkno", idx) Then
            If reader.IsDBNull(idx) Then
                _linkno = 0
            Else
                _linkno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("cashuptillno", idx) Then
            If reader.IsDBNull(idx) Then
                _cashuptillno = Nothing
            Else
                _cashuptillno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("tillno", idx) Then
            If reader.IsDBNull(idx) Then
                _tillno = Nothing
            Else
                _tillno = reader.GetInt32(idx)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
