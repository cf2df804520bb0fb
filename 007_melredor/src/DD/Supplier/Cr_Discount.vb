' Represents a supplier discount row in the CR_DISCOUNT table, keyed by crdiscountno, with
' optional links to a Crmaster supplier through supplierno and to a GL account through
' glaccountno. Setters truncate text to column lengths, hold the percentage inside a precision 7,
' scale 2 range, pass the value through PropertyModify and raise PropertyHasChanged only on a real
' change. Each link pairs a nullable key with a cached object that is dropped whenever the key
' changes. That object is refilled by its load method, either on demand when __AutoLoad is on or
' by an explicit call. Bulk loaders from dictionaries and data readers write fields directly
' without notifications, and _ToDictionary exports the six columns.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports System.Text
Imports csharpworkarounds.Helpers
Imports melredor.DD.Supplier

Namespace DD.Supplier

<Serializable(), DataContract()> Public Class Cr_Discount
    Inherits DDbase
    
    Private _crdiscountno As Integer
    
    ''' <summary>
    ''' Nothing means no supplier; the setter stores Nothing instead of zero.
    ''' </summary>
    Private _supplierno As Integer?
    
    ''' <summary>
    ''' Cached supplier for the current _supplierno, dropped when supplierno changes through its
    ''' setter and refilled by loadSupplier or setSupplier.
    ''' </summary>
    Private _Supplier As melredor.Supplier.Crmaster = Nothing
    
    Private _description As String
    
    Private _nota As String
    
    ''' <summary>
    ''' Nothing means no GL account; zero is turned into Nothing by the setter.
    ''' </summary>
    Private _glaccountno As Integer?
    
    ''' <summary>
    ''' Cached GL account for the current _glaccountno, managed the same way as _Supplier.
    ''' </summary>
    Private _Glaccount As melredor.GL.Glaccount = Nothing
    
    Private _discount_percentage As Decimal
    
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CR_DISCOUNT"
        End Get
    End Property
    
    ''' <summary>
    ''' Setting the key routes through the crdiscountno setter, so PropertyModify and notification
    ''' apply.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
        Get
            Return crdiscountno
        End Get
        Set
            crdiscountno = value
        End Set
    End Property
    
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "crdiscountno"
        End Get
    End Property
    
    Public ReadOnly Property crdiscountno_NiceID() As String
        Get
            Return crdiscountno.ToString
        End Get
    End Property
    
    <DataMember()> _
    Public Overridable Property crdiscountno() As Integer
        Get
            Return _crdiscountno
        End Get
        Set
            Dim changed As Boolean = false
            
            ' PropertyModify may alter the value, and the comparison uses its result, so
            ' reassigning the same number raises nothing.
            Value = PropertyModify("crdiscountno", Value)
            If _crdiscountno <> Value Then
                changed = true
            End If
            If changed Then
                _crdiscountno = Value
                PropertyHasChanged("crdiscountno")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property supplierno() As Integer?
        Get
            Return _supplierno
        End Get
        Set
            ' Setting 0 while supplierno is 12 stores Nothing and notifies; setting 0 when it is
            ' already Nothing is no change.
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = false
            
            Value = PropertyModify("supplierno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_supplierno) Then
                    changed = true
                End If
            Else If Not _supplierno Is Nothing Then
                changed = true
            End If
            If changed Then
                ' The supplier must exist only when a context is attached, the new key is not
                ' Nothing, the context is not loading and __checkForeignExists is on; a failed
                ' check throws before any field changes.
                If Not _ddx Is Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(Value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Cr_Discount]", Value))
                ' Clearing the cache before storing the key stops Supplier from returning the
                ' previous supplier's object.
                _Supplier = Nothing
                _supplierno = Value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property
    
    <Newtonsoft.Json.JsonIgnore, IgnoreDataMember, Browsable(true)> _
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get
            ' No key yields Nothing without any load; a key with nothing cached loads under
            ' __AutoLoad and otherwise throws, so callers without autoload must call loadSupplier
            ' first.
            If Not _supplierno.HasValue Then Return Nothing
            If _Supplier Is Nothing Then
                If __AutoLoad Then
                    loadSupplier
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return _Supplier
        End Get
    End Property
    
    Public ReadOnly Property supplierno_NiceID() As String
        Get
            If Not supplierno.HasValue Then Return Nothing
            Dim v = supplierno
            Return v.ToString
        End Get
    End Property
    
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    
    Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            ' Under __AutoLoad a missing context is not an error; the cache stays empty and
            ' Supplier returns Nothing.
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadSupplier")
        End If
        If Not _supplierno.HasValue Then
            _Supplier = Nothing
            Return
        End If
        ' Fetches when nothing is cached, when reload is set, or when the cached supplier's key
        ' differs from _supplierno; cached chooses LoadCached instead of Load.
        If _Supplier Is Nothing OrElse (reload OrElse (_Supplier Is Nothing OrElse _Supplier.__primarykey <> _supplierno)) Then
            If cached Then
                _Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
            Else
                _Supplier = ddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)
            End If
        End If
    End Sub
    
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        Dim changed As Boolean
        ' A loaded supplier that differs by reference from ob counts as a change, and an unloaded
        ' cache always counts as one; the key test below can still cancel it.
        If isloadedSupplier Then
            If Supplier IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        ElseIf _supplierno IsNot Nothing AndAlso _supplierno = ob.__primarykey Then
            changed = False
        Else
            _supplierno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("supplierno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set
            Dim changed As Boolean = false
            ' Over 50 characters the text is cut to 50 and marked changed immediately, so a long
            ' value whose first 50 characters equal the stored description still notifies.
            If Not Value Is Nothing AndAlso Value.Length > 50 Then
                Value = Value.substring(0, 50)
                changed = true
            End If
            Value = PropertyModify("description", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_description) Then
                    changed = true
                End If
            Else If Not _description Is Nothing Then
                changed = true
            End If
            If changed Then
                _description = Value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set
            Dim changed As Boolean = false
            ' Same rule as description with a 255-character limit.
            If Not Value Is Nothing AndAlso Value.Length > 255 Then
                Value = Value.substring(0, 255)
                changed = true
            End If
            Value = PropertyModify("nota", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_nota) Then
                    changed = true
                End If
            Else If Not _nota Is Nothing Then
                changed = true
            End If
            If changed Then
                _nota = Value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property glaccountno() As Integer?
        Get
            Return _glaccountno
        End Get
        Set
            ' Zero means no GL account: it is turned into Nothing before PropertyModify, matching
            ' supplierno.
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = false
            
            Value = PropertyModify("glaccountno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_glaccountno) Then
                    changed = true
                End If
            Else If Not _glaccountno Is Nothing Then
                changed = true
            End If
            If changed Then
                ' Existence of the GL account is checked under the same conditions as for the
                ' supplier; the lookup is skipped while the context is loading.
                If Not _ddx Is Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(Value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Cr_Discount]", Value))
                ' Dropping the cached account first keeps Glaccount consistent with the new key.
                _Glaccount = Nothing
                _glaccountno = Value
                PropertyHasChanged("glaccountno")
            End If
        End Set
    End Property
    
    <Newtonsoft.Json.JsonIgnore, IgnoreDataMember, Browsable(true)> _
    Public Overridable ReadOnly Property Glaccount() As melredor.GL.Glaccount
        Get
            ' Behaves like Supplier: Nothing without a key, lazy load under __AutoLoad, otherwise
            ' an exception naming loadGlaccount.
            If Not _glaccountno.HasValue Then Return Nothing
            If _Glaccount Is Nothing Then
                If __AutoLoad Then
                    loadGlaccount
                Else
                    Throw New Exception("Attempted to access Glaccount before calling loadGlaccount [GLACCOUNT]")
                End If
            End If
            Return _Glaccount
        End Get
    End Property
    
    Public ReadOnly Property glaccountno_NiceID() As String
        Get
            If Not glaccountno.HasValue Then Return Nothing
            Dim v = glaccountno
            Return v.ToString
        End Get
    End Property
    
    Public Function isloadedGlaccount() As Boolean
        If _Glaccount Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadGlaccount()
        _Glaccount = Nothing
    End Sub
    
    Public Sub loadGlaccount(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            ' Without a context under __AutoLoad this returns silently, leaving Glaccount to
            ' return Nothing.
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGlaccount")
        End If
        If Not _glaccountno.HasValue Then
            _Glaccount = Nothing
            Return
        End If
        ' Reloads on an empty cache, an explicit reload, or a cached account whose key no longer
        ' equals _glaccountno.
        If _Glaccount Is Nothing OrElse (reload OrElse (_Glaccount Is Nothing OrElse _Glaccount.__primarykey <> _glaccountno)) Then
            If cached Then
                _Glaccount = ddx.LoadCached(Of melredor.GL.Glaccount)(_glaccountno)
            Else
                _Glaccount = ddx.Load(Of melredor.GL.Glaccount)(_glaccountno)
            End If
        End If
    End Sub
    
    Public Sub setGlaccount(ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        ' Change detection follows setSupplier: a reference difference or an unloaded cache starts
        ' as a change, and equal keys then cancel it.
        If isloadedGlaccount Then
            If Glaccount IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Glaccount = ob
        If ob Is Nothing Then
            _glaccountno = Nothing
        ElseIf _glaccountno IsNot Nothing AndAlso _glaccountno = ob.__primarykey Then
            changed = False
        Else
            _glaccountno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("glaccountno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property discount_percentage() As Decimal
        Get
            Return _discount_percentage
        End Get
        Set
            Dim changed As Boolean = false
            ' Values above the largest number that fits precision 7, scale 2 are lowered to that
            ' bound, but only when no context is attached or it is not loading; during a load the
            ' value passes through unclamped.
            If Value > MaxValuePrecisionScale(7, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MaxValuePrecisionScale(7, 2)
                End If
            End If
            
            ' The lower bound is applied under the same loading condition, before PropertyModify
            ' sees the value.
            If Value < MinValuePrecisionScale(7, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MinValuePrecisionScale(7, 2)
                End If
            End If
            
            Value = PropertyModify("discount_percentage", Value)
            If _discount_percentage <> Value Then
                changed = true
            End If
            If changed Then
                _discount_percentage = Value
                PropertyHasChanged("discount_percentage")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Type map used by SanitizeDictionary; Supplier and Glaccount are listed with the key type
    ''' Integer?, alongside their key columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(6)
        dict.Add("crdiscountno", GetType(Integer))
        dict.Add("supplierno", GetType(Integer?))
        dict.Add("Supplier", GetType(Integer?))
        dict.Add("description", GetType(String))
        dict.Add("nota", GetType(String))
        dict.Add("glaccountno", GetType(Integer?))
        dict.Add("Glaccount", GetType(Integer?))
        dict.Add("discount_percentage", GetType(Decimal))
        Return dict
    End Function
    
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields,dict)
    End Function
    
    ''' <summary>
    ''' Writes only keys present in dict, straight to the fields, with no truncation, clamping,
    ''' zero-to-Nothing, existence checks, cache reset or notifications.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o_crdiscountno As Object = Nothing
        If dict.TryGetValue("crdiscountno", o_crdiscountno ) Then
            If o_crdiscountno Is System.DBNull.Value Then
                ' DBNull gives the type's default: 0 for crdiscountno and discount_percentage,
                ' Nothing for the nullable keys and strings.
                _crdiscountno  = Nothing
            Else
                _crdiscountno  = CType(o_crdiscountno , integer)
            End If
        End If
        Dim o_supplierno As Object = Nothing
        If dict.TryGetValue("supplierno", o_supplierno ) Then
            If o_supplierno Is System.DBNull.Value Then
                _supplierno  = Nothing
            Else
                _supplierno  = CType(o_supplierno , integer?)
            End If
        End If
        Dim o_description As Object = Nothing
        If dict.TryGetValue("description", o_description ) Then
            If o_description Is System.DBNull.Value Then
                _description  = Nothing
            Else
                _description  = CType(o_description , string)
            End If
        End If
        Dim o_nota As Object = Nothing
        If dict.TryGetValue("nota", o_nota ) Then
            If o_nota Is System.DBNull.Value Then
                _nota  = Nothing
            Else
                _nota  = CType(o_nota , string)
            End If
        End If
        Dim o_glaccountno As Object = Nothing
        If dict.TryGetValue("glaccountno", o_glaccountno ) Then
            If o_glaccountno Is System.DBNull.Value Then
                _glaccountno  = Nothing
            Else
                _glaccountno  = CType(o_glaccountno , integer?)
            End If
        End If
        Dim o_discount_percentage As Object = Nothing
        If dict.TryGetValue("discount_percentage", o_discount_percentage ) Then
            If o_discount_percentage Is System.DBNull.Value Then
                _discount_percentage  = Nothing
            Else
                _discount_percentage  = CType(o_discount_percentage , decimal)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Exports raw field values; unset links appear as Nothing, and object caches are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(6)
        dict.Add("crdiscountno", _crdiscountno)
        dict.Add("supplierno", _supplierno)
        dict.Add("description", _description)
        dict.Add("nota", _nota)
        dict.Add("glaccountno", _glaccountno)
        dict.Add("discount_percentage", _discount_percentage)
        Return dict
    End Function
    
    ''' <summary>
    ''' colidx gives reader ordinals by column name; missing columns are skipped, and values skip
    ''' setter rules.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i as Integer = nothing
        If colidx.TryGetValue("crdiscountno", i) Then
            If reader.IsDBNull(i) Then
                _crdiscountno = nothing
            Else
                _crdiscountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("supplierno", i) Then
            If reader.IsDBNull(i) Then
                _supplierno = nothing
            Else
                _supplierno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = nothing
            Else
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("glaccountno", i) Then
            If reader.IsDBNull(i) Then
                _glaccountno = nothing
            Else
                _glaccountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("discount_percentage", i) Then
            If reader.IsDBNull(i) Then
                _discount_percentage = nothing
            Else
                ' Only the upper bound is enforced here, through Math.Min; a value below the
                ' minimum is stored as read.
                _discount_percentage = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(7, 2))
            End If
        End If
    End Sub
    
End Class

End Namespace
