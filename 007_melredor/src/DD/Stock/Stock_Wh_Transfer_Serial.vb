' Represents one serial-number row of a warehouse transfer. It is stored in the
' STOCK_WH_TRANSFER_SERIAL table keyed by sadjserialno and linked through detailno to a
' Stock_Wh_Transfer_Order_Detail row. Each setter passes the incoming value through
' PropertyModify, compares the result with the backing field and raises PropertyHasChanged only
' when they differ. The linked detail is fetched lazily through the _ddx data context: detailno
' holds the key, _Detail caches the object, and loadDetail, setDetail and unloadDetail keep the
' two in step. _FromDictionary and _FromSQLReader write backing fields directly, skipping setter
' rules and notifications, while _ToDictionary exports the same four columns.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports System.Text
Imports csharpworkarounds.Helpers
Imports melredor.DD.Stock

Namespace DD.Stock

<Serializable(), DataContract()>
Public Class Stock_Wh_Transfer_Serial
    Inherits DDbase
    
    Private _sadjserialno As Integer
    
    ''' <summary>
    ''' Nothing means no linked detail row; the setter never stores zero, because it turns zero into
    ''' Nothing first.
    ''' </summary>
    Private _detailno As Integer?
    
    ''' <summary>
    ''' Cached detail object for the current _detailno, filled by loadDetail or setDetail and
    ''' dropped whenever detailno changes through its setter.
    ''' </summary>
    Private _Detail As melredor.Stock.Stock_Wh_Transfer_Order_Detail = Nothing
    
    Private _serial As String
    
    Private _is_received As Boolean
    
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_WH_TRANSFER_SERIAL"
        End Get
    End Property
    
    ''' <summary>
    ''' Writing the key goes through the sadjserialno setter, so PropertyModify and change
    ''' notification apply to it as well.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
        Get
            Return sadjserialno
        End Get
        Set
            sadjserialno = value
        End Set
    End Property
    
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "sadjserialno"
        End Get
    End Property
    
    Public ReadOnly Property sadjserialno_NiceID() As String
        Get
            Return sadjserialno.ToString
        End Get
    End Property
    
    <DataMember()> _
    Public Overridable Property sadjserialno() As Integer
        Get
            Return _sadjserialno
        End Get
        Set
            Dim changed As Boolean = false
            
            ' PropertyModify runs before the comparison, so a value it alters is the one compared
            ' and stored; setting the current value again raises no notification.
            Value = PropertyModify("sadjserialno", Value)
            If _sadjserialno <> Value Then
                changed = true
            End If
            If changed Then
                _sadjserialno = Value
                PropertyHasChanged("sadjserialno")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property detailno() As Integer?
        Get
            Return _detailno
        End Get
        Set
            ' Zero counts as no link: setting 0 while the key is 7 stores Nothing and raises
            ' PropertyHasChanged, just as setting Nothing would.
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = false
            
            Value = PropertyModify("detailno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_detailno) Then
                    changed = true
                End If
            Else If Not _detailno Is Nothing Then
                changed = true
            End If
            If changed Then
                ' The existence query runs only when a context is attached, the new key is not
                ' Nothing, the context is not loading and __checkForeignExists is on; otherwise
                ' any key is accepted unchecked.
                If Not _ddx Is Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Wh_Transfer_Order_Detail)(Value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_WH_TRANSFER_ORDER_DETAIL #{0} Does Not Exist In Database [Stock_Wh_Transfer_Serial]", Value))
                ' The cache is cleared before the new key is stored, so Detail will not hand back
                ' the row for the old key.
                _Detail = Nothing
                _detailno = Value
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property
    
    <IgnoreDataMember, Browsable(true), Newtonsoft.Json.JsonIgnore> _
    Public Overridable ReadOnly Property Detail() As melredor.Stock.Stock_Wh_Transfer_Order_Detail
        Get
            ' With no key the getter returns Nothing and never loads; with a key but no cached
            ' object it loads only when __AutoLoad is on and otherwise throws.
            If Not _detailno.HasValue Then Return Nothing
            If _Detail Is Nothing Then
                If __AutoLoad Then
                    loadDetail
                Else
                    Throw New Exception("Attempted to access Detail before calling loadDetail [STOCK_WH_TRANSFER_ORDER_DETAIL]")
                End If
            End If
            Return _Detail
        End Get
    End Property
    
    Public ReadOnly Property detailno_NiceID() As String
        Get
            If Not detailno.HasValue Then Return Nothing
            Dim v = detailno
            Return v.ToString
        End Get
    End Property
    
    Public Function isloadedDetail() As Boolean
        If _Detail Is Nothing Then Return False
        Return True
    End Function
    
    Public Sub unloadDetail()
        _Detail = Nothing
    End Sub
    
    Public Sub loadDetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            ' With __AutoLoad on and no context, this returns quietly and _Detail stays Nothing,
            ' so the Detail getter then yields Nothing rather than throwing.
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadDetail")
        End If
        If Not _detailno.HasValue Then
            _Detail = Nothing
            Return
        End If
        ' A fetch happens when nothing is cached, when reload is asked for, or when the cached
        ' object's key no longer matches _detailno; cached selects LoadCached over Load.
        If _Detail Is Nothing OrElse (reload OrElse (_Detail Is Nothing OrElse _Detail.__primarykey <> _detailno)) Then
            If cached Then
                _Detail = ddx.LoadCached(Of melredor.Stock.Stock_Wh_Transfer_Order_Detail)(_detailno)
            Else
                _Detail = ddx.Load(Of melredor.Stock.Stock_Wh_Transfer_Order_Detail)(_detailno)
            End If
        End If
    End Sub
    
    Public Sub setDetail(ob As melredor.Stock.Stock_Wh_Transfer_Order_Detail)
        Dim changed As Boolean
        ' First guess at a change: an already-loaded object that differs by reference from ob
        ' counts as a change, and an unloaded cache always does; the key comparison below then
        ' decides.
        If isloadedDetail Then
            If Detail IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Detail = ob
        If ob Is Nothing Then
            _detailno = Nothing
        ElseIf _detailno IsNot Nothing AndAlso _detailno = ob.__primarykey Then
            changed = False
        Else
            _detailno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("detailno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property serial() As String
        Get
            Return _serial
        End Get
        Set
            Dim changed As Boolean = false
            ' Text over 100 characters is cut to 100 and marks a change at once, so a
            ' 120-character value whose first 100 match the stored serial still raises
            ' PropertyHasChanged.
            If Not Value Is Nothing AndAlso Value.Length > 100 Then
                Value = Value.substring(0, 100)
                changed = true
            End If
            Value = PropertyModify("serial", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_serial) Then
                    changed = true
                End If
            Else If Not _serial Is Nothing Then
                changed = true
            End If
            If changed Then
                _serial = Value
                PropertyHasChanged("serial")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property is_received() As Boolean
        Get
            Return _is_received
        End Get
        Set
            Dim changed As Boolean = false
            
            Value = PropertyModify("is_received", Value)
            If _is_received <> Value Then
                changed = true
            End If
            If changed Then
                _is_received = Value
                PropertyHasChanged("is_received")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Name-to-type map used by SanitizeDictionary; the Detail entry carries the key type Integer?
    ''' rather than the object type.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(4)
        dict.Add("sadjserialno", GetType(Integer))
        dict.Add("detailno", GetType(Integer?))
        dict.Add("Detail", GetType(Integer?))
        dict.Add("serial", GetType(String))
        dict.Add("is_received", GetType(Boolean))
        Return dict
    End Function
    
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields,dict)
    End Function
    
    ''' <summary>
    ''' Only keys present in dict are written, and absent ones keep their value. Fields are set
    ''' directly, so there is no truncation, zero-to-Nothing rule, existence check, cache reset or
    ''' notification.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o_sadjserialno As Object = Nothing
        If dict.TryGetValue("sadjserialno", o_sadjserialno ) Then
            If o_sadjserialno Is System.DBNull.Value Then
                ' DBNull on a non-nullable field stores its default, 0 for the key and False for
                ' is_received below.
                _sadjserialno  = Nothing
            Else
                _sadjserialno  = CType(o_sadjserialno , integer)
            End If
        End If
        Dim o_detailno As Object = Nothing
        If dict.TryGetValue("detailno", o_detailno ) Then
            If o_detailno Is System.DBNull.Value Then
                _detailno  = Nothing
            Else
                _detailno  = CType(o_detailno , integer?)
            End If
        End If
        Dim o_serial As Object = Nothing
        If dict.TryGetValue("serial", o_serial ) Then
            If o_serial Is System.DBNull.Value Then
                _serial  = Nothing
            Else
                _serial  = CType(o_serial , string)
            End If
        End If
        Dim o_is_received As Object = Nothing
        If dict.TryGetValue("is_received", o_is_received ) Then
            If o_is_received Is System.DBNull.Value Then
                _is_received  = Nothing
            Else
                _is_received  = CType(o_is_received , boolean)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Exports raw backing fields under column names; a missing detailno is put in as Nothing, not
    ''' DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict.Add("sadjserialno", _sadjserialno)
        dict.Add("detailno", _detailno)
        dict.Add("serial", _serial)
        dict.Add("is_received", _is_received)
        Return dict
    End Function
    
    ''' <summary>
    ''' colidx maps column names to reader ordinals; columns it lacks are skipped and leave their
    ''' fields unchanged, and values bypass the setters exactly as in _FromDictionary.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i as Integer = nothing
        If colidx.TryGetValue("sadjserialno", i) Then
            If reader.IsDBNull(i) Then
                _sadjserialno = nothing
            Else
                _sadjserialno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("detailno", i) Then
            If reader.IsDBNull(i) Then
                _detailno = nothing
            Else
                _detailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("serial", i) Then
            If reader.IsDBNull(i) Then
                _serial = nothing
            Else
                _serial = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("is_received", i) Then
            If reader.IsDBNull(i) Then
                _is_received = nothing
            Else
                _is_received = reader.GetBoolean(i)
            End If
        End If
    End Sub
    
End Class

End Namespace
